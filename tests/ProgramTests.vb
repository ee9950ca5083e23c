Imports System.IO
Imports BigGustave
Imports Win8_CaptureElementSave
Imports Windows.UI.Xaml
Imports Xunit

' Runs the program as a user would: HOME at a folder of its own, actions on standard input.
Public Class ProgramTests
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own temporary HOME and never
    ''' sees another test's pictures.
    ''' </summary>
    Private ReadOnly home As String = Directory.CreateTempSubdirectory().FullName
    Private ReadOnly photos As String = Path.Combine(home, "Pictures", "PhotoImage")

    ' Gives the screen printed after the launch, then one per action.
    Private Function Run(ParamArray actions As String()) As String()
        Environment.SetEnvironmentVariable("HOME", home)
        Dim output As New StringWriter()
        ' Actions are joined by line feeds, so ReadLine returns Nothing after the last one and the
        ' message loop ends.
        Console.SetIn(New StringReader(String.Join(vbLf, actions)))
        Console.SetOut(output)
        Program.Main()
        ' Each screen prints six lines, one per named element, so index 0 is the launch screen and
        ' index k is the screen after the k-th action.
        Return output.ToString().Split(vbLf).Chunk(6).Select(Function(lines) String.Join(vbLf, lines)).ToArray()
    End Function

    Private Sub SavePng(name As String, width As Integer, height As Integer)
        Directory.CreateDirectory(photos)
        File.WriteAllBytes(Path.Combine(photos, name), PngBuilder.Create(width, height, False).Save())
    End Sub

    <Fact>
    Public Sub StartOpensPhotoImageAndEnablesListOnlyWithPictures()
        Dim screen = Run()(0)
        Assert.True(Directory.Exists(photos))
        Assert.Contains("CaptureElement1: preview", screen)
        Assert.Contains("ichiranButton: disabled", screen)
        ' The second Run reuses the same HOME, so the picture saved between the runs is there at
        ' launch.
        SavePng("1.png", 4, 3)
        Assert.Contains("ichiranButton: enabled", Run()(0))
    End Sub

    <Fact>
    Public Sub SaveWritesA640x480PngNamedByTheTime()
        Dim screen = Run("saveButton", "saveButton")(2)
        Assert.Contains("messageTextBlock: 保存しました。", screen)
        Assert.Contains("ichiranButton: enabled", screen)
        Assert.Equal(2, Directory.GetFiles(photos).Length)
        Dim saved = Directory.GetFiles(photos).Max()
        Assert.Matches("^\d{14}\.png$", Path.GetFileName(saved))
        Dim picture = Png.Open(File.ReadAllBytes(saved))
        Assert.Equal({640, 480}, {picture.Width, picture.Height})
    End Sub

    <Fact>
    Public Sub ListShowsEachPictureAndClearsTheMessage()
        SavePng("1.png", 320, 240)
        Dim screen = Run("saveButton", "ichiranButton")(2)
        Assert.Contains("ListBox1: 2 items, -1 selected", screen)
        ' A line feed right after the label means the text is empty.
        Assert.Contains("messageTextBlock: " & vbLf, screen)
        Dim items As IList = Window.Current.Content.Content.FindName("ListBox1").ItemsSource
        ' The order follows the ordinal file order the stub's GetFilesAsync gives, with 1.png
        ' expected before the saved 640-wide picture.
        Assert.Equal({320, 640}, items.Cast(Of ImageInfo).Select(Function(item) item.画像名.PixelWidth))
    End Sub

    <Fact>
    Public Sub PickShowsThatPictureAndRefillKeepsIt()
        SavePng("1.png", 320, 240)
        SavePng("2.png", 160, 120)
        Dim screens = Run("ichiranButton", "ListBox1 1", "ichiranButton")
        Assert.Contains("Image1: 160x120", screens(2))
        ' Refilling sets ItemsSource, which in the stub resets the selection to -1 and raises
        ' SelectionChanged, yet Image1 must keep the picked picture.
        Assert.Contains("ListBox1: 2 items, -1 selected", screens(3))
        Assert.Contains("Image1: 160x120", screens(3))
    End Sub
End Class
