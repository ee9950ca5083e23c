Imports Windows.Media.Capture
Imports Windows.Media.MediaProperties
Imports Windows.Storage
Imports Windows.Storage.Streams
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Media.Imaging

''' <summary>
''' それ自体で使用できる空白ページまたはフレーム内に移動できる空白ページ。
''' </summary>
Public NotInheritable Class MainPage
    Inherits Page

    ''' <summary>
    ''' Item i in ListBox1 corresponds to file i here; only ichiranButton_Click refreshes both
    ''' together.
    ''' </summary>
    Private myPhotos As IReadOnlyCollection(Of IStorageFile)

    '画像を撮影するオブジェクト
    Private myMediaCapture As New MediaCapture()


    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' このページがフレームに表示されるときに呼び出されます。
    ''' </summary>
    ''' <param name="e">このページにどのように到達したかを説明するイベント データ。Parameter 
    ''' プロパティは、通常、ページを構成するために使用されます。</param>
    Protected Overrides Async Sub OnNavigatedTo(e As Navigation.NavigationEventArgs)
        'これはお約束で必ずすること
        Await myMediaCapture.InitializeAsync()

        'CaptureElementを選択したカメラに関連付ける
        CaptureElement1.Source = myMediaCapture

        'プレビューを開始する
        Await myMediaCapture.StartPreviewAsync()

        '「PhotoImage」のフォルダがある場合取得し、なければ作る
        Dim imageFolder = Await KnownFolders.PicturesLibrary.
            CreateFolderAsync("PhotoImage", CreationCollisionOption.OpenIfExists)

        'フォルダ 内のファイルの一覧を得る
        ' The folder was just opened or created, so an empty result means no photos yet.
        myPhotos = Await imageFolder.GetFilesAsync()

        '写真が一枚もない場合は、[ 一覧表示 ] ボタンは使用不可にする
        If myPhotos.Count > 0 Then
            ichiranButton.IsEnabled = True
        Else
            ichiranButton.IsEnabled = False
        End If
    End Sub

    'カメラに写っている映像を撮影し、保存
    Private Async Sub saveButton_Click(sender As Object, e As RoutedEventArgs) Handles saveButton.Click

        'フォルダを取得し、なければ作る
        Dim imageFolder = Await KnownFolders.PicturesLibrary.
            CreateFolderAsync("PhotoImage", CreationCollisionOption.OpenIfExists)

        'フォルダ 内に新規にファイルを作る
        'ファイル名に付加できないを記号を省いて現在日時を文字列に
        Dim imageFile = Await imageFolder.CreateFileAsync(DateTime.Now.ToString("yyyyMMddHHmmss") & ".png", CreationCollisionOption.GenerateUniqueName)

        '保存する画像の形式とサイズを指定する
        Dim properties = New ImageEncodingProperties()
        properties.Subtype = "PNG"
        ' 640 by 480 matches the CaptureElement size in the page.
        properties.Width = 640
        properties.Height = 480

        '指定されたファイルにキャプチャ
        Await myMediaCapture.CapturePhotoToStorageFileAsync(properties, imageFile)
        messageTextBlock.Text = "保存しました。"
        ' Reached only after the capture finished, so at least one photo now exists.
        ichiranButton.IsEnabled = True
    End Sub

    'フォルダ内のファイルを画像として一覧表示する
    Private Async Sub ichiranButton_Click(sender As Object, e As RoutedEventArgs) Handles ichiranButton.Click

        '「PhotoImage」のフォルダがある場合取得し、なければ作る
        Dim imageFolder = Await KnownFolders.PicturesLibrary.
            CreateFolderAsync("PhotoImage", CreationCollisionOption.OpenIfExists)

        'フォルダ 内のファイルの一覧を得る
        ' Reloading here keeps myPhotos in the same order as the list items, so a ListBox1 index
        ' picks the matching file, and shots saved since the page opened are included.
        myPhotos = Await imageFolder.GetFilesAsync()

        Dim images As New List(Of ImageInfo)
        For Each photo As IStorageFile In myPhotos
            'ビットマップを生成する
            Dim source As New BitmapImage

            'BitmapImageに、ストレージFile のデータを入れる
            '※まず IStorageFile を IRandomAccessStreamReference に変換し、さらに IRandomAccessStreamWithContentType にする
            Using imageStream = Await photo.OpenReadAsync()
                source.SetSource(imageStream)
            End Using
            ' The list template binds each Image Source to 画像名.
            images.Add(New ImageInfo With {.画像名 = source})
        Next

        'ListBox1 に、image を追加する
        ListBox1.ItemsSource = images

        ' Clears the save message once the list is shown.
        messageTextBlock.Text = String.Empty
    End Sub

    'リストボックスのいづれかが選択されたとき
    Private Async Sub ListBox1_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles ListBox1.SelectionChanged
        ' SelectedIndex is -1 when ListBox1 is refilled and nothing is chosen yet; the empty Catch
        ' then leaves Image1 as it was.
        Try
            Dim source As New BitmapImage

            'BitmapImageに、ストレージFile のデータを入れる
            '※まず IStorageFile を IRandomAccessStreamReference に変換し、さらに IRandomAccessStreamWithContentType にする
            Using imageStream = Await myPhotos(ListBox1.SelectedIndex).OpenReadAsync()
                source.SetSource(imageStream)
            End Using

            '選択されている画像を Image コントロールに表示する
            Image1.Source = source
        Catch
        End Try

    End Sub
End Class
