Imports Windows.UI.Xaml.Media.Imaging

''' <summary>
''' ListBox1 の項目。DataTemplate の Image は 画像名 を表示します。
''' </summary>
Public Class ImageInfo
    Public Property 画像名 As BitmapImage
End Class
