' Stands in for what the XAML compiler generates from MainPage.xaml, and for the program's Main.
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls

Partial Class MainPage
    Friend WithEvents CaptureElement1 As CaptureElement
    Friend WithEvents saveButton As Button
    Friend WithEvents ichiranButton As Button
    Friend WithEvents messageTextBlock As TextBlock
    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents Image1 As Image

    Public Sub InitializeComponent()
        Application.LoadComponent(Me, New Uri("ms-appx:///MainPage.xaml"))
        CaptureElement1 = FindName("CaptureElement1")
        saveButton = FindName("saveButton")
        ichiranButton = FindName("ichiranButton")
        messageTextBlock = FindName("messageTextBlock")
        ListBox1 = FindName("ListBox1")
        Image1 = FindName("Image1")
    End Sub
End Class

Public Module Program
    Public Sub Main()
        Application.Start(Function(p) New App())
    End Sub
End Module
