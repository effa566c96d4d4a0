' Stand-in for Windows' app model and XAML UI, which run only on Windows: the console is the
' window, a typed line that names a button clicks it, and the end of input suspends the app.
Imports System.IO
Imports System.Reflection
Imports <xmlns="http://schemas.microsoft.com/winfx/2006/xaml/presentation">
Imports <xmlns:x="http://schemas.microsoft.com/winfx/2006/xaml">
Imports Windows.ApplicationModel
Imports Windows.ApplicationModel.Activation
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Navigation

Namespace Windows.ApplicationModel
    Public Class SuspendingEventArgs
        Public ReadOnly Property SuspendingOperation As New SuspendingOperation
    End Class

    Public Class SuspendingOperation
        Public Function GetDeferral() As SuspendingDeferral
            Return New SuspendingDeferral
        End Function
    End Class

    Public Class SuspendingDeferral
        Public Sub Complete()
            Console.WriteLine("suspended")
        End Sub
    End Class
End Namespace

Namespace Windows.ApplicationModel.Activation
    Public Enum ApplicationExecutionState
        NotRunning
        Terminated
    End Enum

    Public Class LaunchActivatedEventArgs
        Public Property Arguments As String
        Public Property PreviousExecutionState As ApplicationExecutionState
        Public Property PrelaunchActivated As Boolean
    End Class
End Namespace

Namespace Windows.UI.Xaml
    Public Class DebugSettings
        Public Property EnableFrameRateCounter As Boolean
    End Class

    Public Class Application
        Public ReadOnly Property DebugSettings As New DebugSettings
        Public Event Suspending(sender As Object, e As SuspendingEventArgs)

        Protected Overridable Sub OnLaunched(e As LaunchActivatedEventArgs)
        End Sub

        Public Shared Sub Start(callback As Func(Of Application))
            Dim app = callback()
            app.OnLaunched(New LaunchActivatedEventArgs)
            Dim line = Console.ReadLine()
            Do Until line Is Nothing
                Dim button = Window.Current.Page.Buttons.Find(Function(b) line.Equals(b.Content))
                If button IsNot Nothing Then
                    Console.WriteLine("clicked " & line)
                    button.RaiseClick()
                End If
                line = Console.ReadLine()
            Loop
            app.SuspendingEvent?.Invoke(app, New SuspendingEventArgs)
        End Sub

        ' Makes each Button of the XAML file a Button of the page, in the field its x:Name names.
        Public Shared Sub LoadComponent(component As Object, resourceLocator As Uri)
            ' Only Button elements become objects in this stub, each also added to the page's
            ' Buttons list; UWP's LoadComponent builds the whole element tree from the XAML.
            Dim xaml = XDocument.Load(Path.Combine(AppContext.BaseDirectory, resourceLocator.AbsolutePath.TrimStart("/"c)))
            For Each element In xaml...<Button>
                Dim button As New Button With {.Content = element.@Content}
                component.GetType().GetProperty(element.@x:Name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(component, button)
                DirectCast(component, Page).Buttons.Add(button)
            Next
        End Sub
    End Class

    Public Class Window
        Public Shared ReadOnly Property Current As New Window
        Public Property Content As UIElement

        Friend ReadOnly Property Page As Page
            Get
                Return DirectCast(DirectCast(Content, Frame).Content, Page)
            End Get
        End Property

        ''' <summary>
        ''' This prints the button captions on one line, where UWP shows the window on screen.
        ''' </summary>
        Public Sub Activate()
            Console.WriteLine(String.Join(" ", Page.Buttons.Select(Function(b) "[" & b.Content & "]")))
        End Sub
    End Class

    Public Class UIElement
    End Class

    Public Class RoutedEventArgs
    End Class
End Namespace

Namespace Windows.UI.Xaml.Controls
    Public Class Page
        Inherits UIElement
        Friend ReadOnly Buttons As New List(Of Button)
    End Class

    Public Class Button
        Inherits UIElement
        Public Property Content As Object
        Public Event Click(sender As Object, e As RoutedEventArgs)

        Friend Sub RaiseClick()
            RaiseEvent Click(Me, New RoutedEventArgs)
        End Sub
    End Class

    Public Class Frame
        Inherits UIElement
        Public Property Content As Object
        Public Event NavigationFailed(sender As Object, e As NavigationFailedEventArgs)

        ''' <summary>
        ''' The parameter is ignored in this stub, while UWP hands it to the new page's
        ''' OnNavigatedTo.
        ''' </summary>
        Public Function Navigate(sourcePageType As Type, parameter As Object) As Boolean
            Try
                Content = Activator.CreateInstance(sourcePageType)
                Return True
            Catch
                RaiseEvent NavigationFailed(Me, New NavigationFailedEventArgs With {.SourcePageType = sourcePageType})
                Return False
            End Try
        End Function
    End Class
End Namespace

Namespace Windows.UI.Xaml.Navigation
    Public Class NavigationFailedEventArgs
        Public Property SourcePageType As Type
    End Class
End Namespace
