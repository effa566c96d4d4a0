Imports Windows.ApplicationModel
Imports Windows.ApplicationModel.Activation
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Navigation

''' <summary>
''' Provides application-specific behavior to supplement the default Application class.
''' </summary>
NotInheritable Class App
    Inherits Application

    ''' <summary>
    ''' Initializes the singleton application object.  This is the first line of authored code
    ''' executed, and as such is the logical equivalent of main() or WinMain().
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Invoked when the application is launched normally by the end user.  Other entry points
    ''' will be used such as when the application is launched to open a specific file.
    ''' </summary>
    ''' <param name="e">Details about the launch request and process.</param>
    Protected Overrides Sub OnLaunched(e As Windows.ApplicationModel.Activation.LaunchActivatedEventArgs)

        ' The frame-rate counter is switched on only while a debugger is attached, so normal runs
        ' show no overlay.
        If (Debugger.IsAttached) Then
            Me.DebugSettings.EnableFrameRateCounter = True
        End If

        ' On a repeat activation the window already holds the frame built below, so it is reused
        ' rather than replaced.
        Dim rootFrame As Frame = TryCast(Window.Current.Content, Frame)

        ' Do not repeat app initialization when the Window already has content,
        ' just ensure that the window is active.
        If rootFrame Is Nothing Then
            ' Create a Frame to act as the navigation context and navigate to the first page.
            rootFrame = New Frame()

            ' A failed navigation throws with the page type's name instead of leaving an empty
            ' frame.
            AddHandler rootFrame.NavigationFailed, AddressOf OnNavigationFailed

            If (e.PreviousExecutionState = ApplicationExecutionState.Terminated) Then
            End If

            ' Place the frame in the current Window.
            Window.Current.Content = rootFrame
        End If

        ' A prelaunched app neither navigates nor activates; the frame stays empty, so the next
        ' normal launch navigates then.
        If e.PrelaunchActivated = False Then
            If rootFrame.Content Is Nothing Then
                ' Navigate to the top-level page, passing any required
                ' parameter as required.
                rootFrame.Navigate(GetType(MainPage), e.Arguments)
            End If

            ' Ensure the current window is active.
            Window.Current.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Invoked when the Navigation Not Found.
    ''' </summary>
    ''' <param name="sender">The Frame which failed navigation.</param>
    ''' <param name="e">Details about the navigation failure.</param>
    Private Sub OnNavigationFailed(sender As Object, e As NavigationFailedEventArgs)
        Throw New Exception("Failed to load Page " + e.SourcePageType.FullName)
    End Sub

    ''' <summary>
    ''' Invoked when application execution is being suspended.  Application state is saved
    ''' without knowing whether the application will be terminated or resumed with the contents
    ''' of memory still intact.
    ''' </summary>
    ''' <param name="sender">The source of the suspend request.</param>
    ''' <param name="e">Details about the suspend request.</param>
    Private Sub OnSuspending(sender As Object, e As SuspendingEventArgs) Handles Me.Suspending
        ' The deferral is completed at once because nothing is saved, so suspension is not held
        ' up.
        Dim deferral As SuspendingDeferral = e.SuspendingOperation.GetDeferral()
        deferral.Complete()
    End Sub

End Class
