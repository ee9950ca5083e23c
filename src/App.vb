Imports Windows.ApplicationModel.Activation
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls

''' <summary>
''' アプリケーションの起動時に MainPage を表示します。
''' </summary>
Public NotInheritable Class App
    Inherits Application

    ''' <summary>
    ''' Navigates a new Frame to MainPage before setting it as window content and activating, so the
    ''' page already exists when shown.
    ''' </summary>
    Protected Overrides Sub OnLaunched(e As LaunchActivatedEventArgs)
        Dim rootFrame As New Frame()
        rootFrame.Navigate(GetType(MainPage))
        Window.Current.Content = rootFrame
        Window.Current.Activate()
    End Sub
End Class
