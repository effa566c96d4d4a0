' The page's fields and loading, which UWP's XAML compiler generates from MainPage.xaml on Windows.
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls

Partial Class MainPage
    Friend WithEvents button As Button
    Friend WithEvents button1 As Button

    Private Sub InitializeComponent()
        Application.LoadComponent(Me, New Uri("ms-appx:///MainPage.xaml"))
    End Sub
End Class
