' The app's start, which UWP's XAML compiler generates from App.xaml on Windows.
Partial Class App
    Shared Sub Main()
        Start(Function() New App())
    End Sub

    Private Sub InitializeComponent()
        LoadComponent(Me, New Uri("ms-appx:///App.xaml"))
    End Sub
End Class
