' Start finds and opens the first BlinkStick, then loops writing random colours to random LEDs
' until Stop sets a flag; pressing Start while that loop still runs only clears the flag, so one
' loop continues.
Imports BlinkStickUniversal
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls

Public NotInheritable Class MainPage
    Inherits Page

    Dim theBS As BlinkStick

    Dim mStop As Boolean

    ''' <summary>
    ''' Set while the colour loop is active, so Start never begins a second loop.
    ''' </summary>
    Dim mRunning As Boolean

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Private Sub button1_Click(sender As Object, e As RoutedEventArgs) Handles button1.Click
        mStop = True
    End Sub

    Private Async Sub button_Click(sender As Object, e As RoutedEventArgs) Handles button.Click

        ' Start again keeps the one loop going, even one still ending after Stop.
        If mRunning Then
            mStop = False
            Return
        End If
        mRunning = True

        theBS = Await BlinkStick.FindFirstAsync

        If theBS Is Nothing Then
            ' Cleared so a later Start can search again.
            mRunning = False
            Return
        End If

        Await theBS.OpenDeviceAsync(BlinkStickDeviceEnum.BlinkStickPro)

        theBS.Mode = 2

        Dim rand = New Random()
        Dim ledIndex As Integer
        Dim theColour As RgbColor

        mStop = False

        Do
            ' Next(59) yields 0 to 58, and each Next(254) below yields 0 to 253 per channel.
            ledIndex = rand.Next(59)
            theColour = RgbColor.FromRgb(rand.Next(254), rand.Next(254), rand.Next(254))
            Await theBS.SetColorAsync(0, ledIndex, theColour)
        Loop Until mStop
        mRunning = False
    End Sub
End Class
