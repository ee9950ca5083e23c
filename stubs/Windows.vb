' A plain stand-in of the Windows Runtime: only the members that the app calls. Its window is the
' console; the camera is a device, here one that gives blank frames.
Namespace Windows.ApplicationModel.Activation
    Public Class LaunchActivatedEventArgs
    End Class
End Namespace

Namespace Windows.Media.Capture
    Public Class MediaCapture
        Friend Previewing As Boolean

        ''' <summary>
        ''' Completes at once without touching any device, whereas the platform's InitializeAsync
        ''' looks for a camera and fails when none is present or access is refused.
        ''' </summary>
        Public Function InitializeAsync() As Task
            Return Task.CompletedTask
        End Function

        Public Function StartPreviewAsync() As Task
            Previewing = True
            Return Task.CompletedTask
        End Function

        ' Writes one blank frame of the asked size into the file.
        Public Function CapturePhotoToStorageFileAsync(type As MediaProperties.ImageEncodingProperties, file As Storage.IStorageFile) As Task
            ' The Subtype of the encoding properties is ignored and the file is always PNG,
            ' whereas the platform encodes to the format those properties name, such as JPEG.
            IO.File.WriteAllBytes(file.Path, BigGustave.PngBuilder.Create(type.Width, type.Height, False).Save())
            Return Task.CompletedTask
        End Function
    End Class
End Namespace

Namespace Windows.Media.MediaProperties
    Public Class ImageEncodingProperties
        Public Subtype As String, Width, Height As UInteger
    End Class
End Namespace

Namespace Windows.Storage
    Public Enum CreationCollisionOption
        GenerateUniqueName = 0
        OpenIfExists = 3
    End Enum

    Public Class KnownFolders
        ' The user's Pictures folder: $HOME/Pictures here.
        Public Shared ReadOnly Property PicturesLibrary As StorageFolder
            Get
                Return New StorageFolder With {.Path = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures, Environment.SpecialFolderOption.Create)}
            End Get
        End Property
    End Class

    Public Interface IStorageFile
        ReadOnly Property Path As String
        Function OpenReadAsync() As Task(Of Streams.RandomAccessStreamWithContentType)
    End Interface

    Public Class StorageFile
        Implements IStorageFile

        Public Property Path As String Implements IStorageFile.Path

        Public Function OpenReadAsync() As Task(Of Streams.RandomAccessStreamWithContentType) Implements IStorageFile.OpenReadAsync
            Return Task.FromResult(New Streams.RandomAccessStreamWithContentType(Path))
        End Function
    End Class

    Public Class StorageFolder
        Public Path As String

        ' Opens the folder, or creates it when it is not there.
        Public Function CreateFolderAsync(desiredName As String, options As CreationCollisionOption) As Task(Of StorageFolder)
            ' The options argument is ignored and an existing folder is always opened, whereas on
            ' the platform only OpenIfExists does that; the other options fail or make a new name.
            Return Task.FromResult(New StorageFolder With {.Path = IO.Directory.CreateDirectory(IO.Path.Combine(Path, desiredName)).FullName})
        End Function

        ' Creates an empty file. A taken name fails, or with GenerateUniqueName gets " (2)", " (3)"...
        Public Function CreateFileAsync(desiredName As String, options As CreationCollisionOption) As Task(Of StorageFile)
            Dim file = IO.Path.Combine(Path, desiredName), n = 1
            Do While options = CreationCollisionOption.GenerateUniqueName AndAlso IO.File.Exists(file)
                n += 1
                file = IO.Path.Combine(Path, $"{IO.Path.GetFileNameWithoutExtension(desiredName)} ({n}){IO.Path.GetExtension(desiredName)}")
            Loop
            ' With OpenIfExists a taken name throws here, whereas the platform opens and returns
            ' the existing file.
            IO.File.Open(file, IO.FileMode.CreateNew).Dispose()
            Return Task.FromResult(New StorageFile With {.Path = file})
        End Function

        Public Function GetFilesAsync() As Task(Of List(Of StorageFile))
            Return Task.FromResult(IO.Directory.GetFiles(Path).Order(StringComparer.Ordinal).Select(Function(f) New StorageFile With {.Path = f}).ToList())
        End Function
    End Class
End Namespace

Namespace Windows.Storage.Streams
    Public Class RandomAccessStreamWithContentType
        Inherits IO.FileStream

        Friend Sub New(path As String)
            MyBase.New(path, IO.FileMode.Open, IO.FileAccess.Read)
        End Sub
    End Class
End Namespace

Namespace Windows.UI.Xaml
    Public Class RoutedEventArgs
    End Class

    Public Class FrameworkElement
        Friend ReadOnly Names As New Dictionary(Of String, Object)

        Public Function FindName(name As String) As Object
            Return Names.GetValueOrDefault(name)
        End Function
    End Class

    Public Class Window
        Public Shared ReadOnly Property Current As New Window
        Public Property Content As Object

        ''' <summary>
        ''' Does nothing here; on the platform it shows the window and brings it to the foreground.
        ''' </summary>
        Public Sub Activate()
        End Sub
    End Class

    Public Class Application
        Protected Overridable Sub OnLaunched(args As ApplicationModel.Activation.LaunchActivatedEventArgs)
        End Sub

        ' Makes each element of the XAML that has an x:Name and puts it in the name scope.
        Public Shared Sub LoadComponent(component As FrameworkElement, resourceLocator As Uri)
            Dim x As XNamespace = "http://schemas.microsoft.com/winfx/2006/xaml"
            Dim xaml = XDocument.Load(IO.Path.Combine(AppContext.BaseDirectory, resourceLocator.AbsolutePath.TrimStart("/"c)))
            For Each name In xaml.Descendants().Attributes(x + "Name")
                Dim element = Activator.CreateInstance(Type.GetType("Windows.UI.Xaml.Controls." & name.Parent.Name.LocalName))
                For Each attribute In name.Parent.Attributes()
                    Dim [property] = element.GetType().GetProperty(attribute.Name.LocalName)
                    [property]?.SetValue(element, Convert.ChangeType(attribute.Value, [property].PropertyType))
                Next
                component.Names.Add(name.Value, element)
            Next
        End Sub

        ' The message loop: launches the app, then runs each line of standard input as one action.
        Public Shared Sub Start(callback As Func(Of Object, Application))
            callback(Nothing).OnLaunched(New ApplicationModel.Activation.LaunchActivatedEventArgs())
            Dim page As FrameworkElement = CType(Window.Current.Content, Controls.Frame).Content
            Dim action = ""
            Do
                Dim words = action.Split(" "c)
                Dim target = page.FindName(words(0))
                If TypeOf target Is Controls.Button Then CType(target, Controls.Button).Press()
                If TypeOf target Is Controls.ListBox Then target.SelectedIndex = CInt(words(1))
                For Each element In page.Names
                    Console.WriteLine($"{element.Key}: {element.Value}")
                Next
                action = Console.ReadLine()
            Loop Until action Is Nothing
        End Sub
    End Class
End Namespace

Namespace Windows.UI.Xaml.Navigation
    Public Class NavigationEventArgs
    End Class
End Namespace

Namespace Windows.UI.Xaml.Controls
    Public Class SelectionChangedEventArgs
    End Class

    Public Class Page
        Inherits FrameworkElement

        Protected Friend Overridable Sub OnNavigatedTo(e As Navigation.NavigationEventArgs)
        End Sub
    End Class

    Public Class Frame
        Public Property Content As Object

        Public Sub Navigate(sourcePageType As Type)
            Content = Activator.CreateInstance(sourcePageType)
            CType(Content, Page).OnNavigatedTo(New Navigation.NavigationEventArgs())
        End Sub
    End Class

    Public Class CaptureElement
        Public Property Source As Windows.Media.Capture.MediaCapture

        Public Overrides Function ToString() As String
            Return If(Source?.Previewing, "preview", "no preview")
        End Function
    End Class

    Public Class Button
        Public Property IsEnabled As Boolean = True
        Public Event Click(sender As Object, e As RoutedEventArgs)

        ' A click; a disabled button ignores it, as on screen.
        Friend Sub Press()
            If IsEnabled Then RaiseEvent Click(Me, New RoutedEventArgs())
        End Sub

        Public Overrides Function ToString() As String
            Return If(IsEnabled, "enabled", "disabled")
        End Function
    End Class

    Public Class TextBlock
        Public Property Text As String = ""

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Class ListBox
        Private items As IList, index As Integer = -1
        Public Event SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        Public Property ItemsSource As IList
            Get
                Return items
            End Get
            Set(value As IList)
                items = value
                SelectedIndex = -1
            End Set
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return index
            End Get
            Set(value As Integer)
                If value = index Then Return
                index = value
                RaiseEvent SelectionChanged(Me, New SelectionChangedEventArgs())
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return $"{If(items?.Count, 0)} items, {index} selected"
        End Function
    End Class

    Public Class Image
        Public Property Source As Media.Imaging.BitmapImage

        Public Overrides Function ToString() As String
            Return If(Source Is Nothing, "empty", $"{Source.PixelWidth}x{Source.PixelHeight}")
        End Function
    End Class
End Namespace

Namespace Windows.UI.Xaml.Media.Imaging
    Public Class BitmapImage
        Public PixelWidth, PixelHeight As Integer

        ''' <summary>
        ''' Reads only the width and height of a PNG, whereas the platform decodes the pixels of any
        ''' supported image format.
        ''' </summary>
        Public Sub SetSource(streamSource As IO.Stream)
            Dim png = BigGustave.Png.Open(streamSource)
            PixelWidth = png.Width
            PixelHeight = png.Height
        End Sub
    End Class
End Namespace
