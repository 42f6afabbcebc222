' Stand-in of the Windows Runtime and the Bing Maps control, which run only on Windows: the types and
' members that the app calls. It draws nothing; what the host would show, it prints on standard output.

Namespace Windows.Foundation
    Public Structure Rect
        Public Width, Height As Double
    End Structure
End Namespace

Namespace Windows.UI.Xaml
    Public Class Application
        Public Shared Current As Application
        Public Resources As New Dictionary(Of Object, Object)
        Public Event Suspending(sender As Object, e As ApplicationModel.SuspendingEventArgs)

        Protected Overridable Sub OnLaunched(args As ApplicationModel.Activation.LaunchActivatedEventArgs)
        End Sub

        ''' <summary>Creates the elements of the .xaml file beside the program and joins them to the component.</summary>
        Public Shared Sub LoadComponent(component As Object, resourceLocator As Uri)
            Dim x As XNamespace = "http://schemas.microsoft.com/winfx/2006/xaml"
            For Each e In XElement.Load(AppContext.BaseDirectory & resourceLocator.AbsolutePath).Descendants()
                ' Keyed resources are stored as the element's text, not as the objects that a XAML
                ' parse would build.
                If e.Attribute(x + "Key") IsNot Nothing Then component.Resources(e.Attribute(x + "Key").Value) = e.Value
                ' Elements that only lay out or style have no type here and are skipped.
                Dim t = GetType(Application).Assembly.GetTypes().FirstOrDefault(Function(c) c.Name = e.Name.LocalName)
                If t Is Nothing Then Continue For
                Dim element = Activator.CreateInstance(t)
                For Each a In e.Attributes()
                    Dim ev = t.GetEvent(a.Name.LocalName), p = t.GetProperty(a.Name.LocalName)
                    If a.Name = x + "Name" Then
                        Window.Current.Named(a.Value) = element
                        component.GetType().GetProperty(a.Value, BindingFlags.NonPublic Or BindingFlags.Instance)?.SetValue(component, element)
                    ElseIf ev IsNot Nothing Then
                        ev.AddEventHandler(element, [Delegate].CreateDelegate(ev.EventHandlerType, component, a.Value))
                    ElseIf p IsNot Nothing Then
                        p.SetValue(element, a.Value)
                    End If
                Next
            Next
        End Sub

        ''' <summary>The host: launches the app, then runs the gestures read from standard input, one a line.</summary>
        Public Shared Sub Start(callback As Func(Of Object, Application))
            Dim ui As New UIThread
            SynchronizationContext.SetSynchronizationContext(ui)
            Window.Current = New Window
            Current = callback(Nothing)
            Dim state = ApplicationModel.Activation.ApplicationExecutionState.NotRunning
            Dim line = "launch"
            Do
                Dim w = line.Split(" "c, 3)
                Select Case w(0)
                    Case "launch"
                        Current.OnLaunched(New ApplicationModel.Activation.LaunchActivatedEventArgs With {.PreviousExecutionState = state})
                        state = ApplicationModel.Activation.ApplicationExecutionState.Running
                    Case "settings"
                        ApplicationSettings.SettingsPane.Show()
                    Case "pick"
                        Dim command = Window.Current.Pane.Commands.First(Function(c) c.Label = line.Substring(5))
                        command.Invoked(command)
                    Case "type"
                        Window.Current.Named(w(1)).Text = If(w.Length > 2, w(2), "")
                    Case "click"
                        Window.Current.Named(w(1)).OnClick()
                    Case "suspend"
                        Current.OnSuspending()
                End Select
                ui.RunPending()
                line = Console.ReadLine()
            Loop Until line Is Nothing
        End Sub

        Private Sub OnSuspending()
            RaiseEvent Suspending(Me, New ApplicationModel.SuspendingEventArgs)
        End Sub
    End Class

    ''' <summary>The host's UI thread: async work that a gesture starts runs here to its end.</summary>
    Friend Class UIThread
        Inherits SynchronizationContext
        Private ReadOnly Work As New Concurrent.BlockingCollection(Of Action)
        Private Running As Integer

        Public Overrides Sub Post(d As SendOrPostCallback, state As Object)
            Work.Add(Sub() d(state))
        End Sub

        Public Overrides Sub OperationStarted()
            Running += 1
        End Sub

        Public Overrides Sub OperationCompleted()
            Running -= 1
        End Sub

        Sub RunPending()
            While Running > 0 OrElse Work.Count > 0
                Work.Take()()
            End While
        End Sub
    End Class

    Public Class Window
        Public Shared Current As Window
        Public Content As Object
        ''' <summary>
        ''' This size is fixed here, whereas the Windows Runtime reports the window's actual bounds.
        ''' </summary>
        Public Bounds As New Foundation.Rect With {.Width = 1366, .Height = 768}
        Friend Pane As New ApplicationSettings.SettingsPane
        Friend Named As New Dictionary(Of String, Object)

        Public Sub Activate()
            Console.WriteLine("Window: " & Content.Content.GetType().Name)
        End Sub
    End Class

    Public Class RoutedEventArgs
    End Class

    Public Class FrameworkElement
        Public Width, Height As Double
        Public Parent As Object
        Friend Values As New Dictionary(Of Object, Object)

        Public Sub SetValue(dp As Object, value As Object)
            Values(dp) = value
        End Sub
    End Class
End Namespace

Namespace Windows.UI.Xaml.Controls
    Public Class Frame
        Public Content As Object

        Public Function Navigate(sourcePageType As Type, parameter As Object) As Boolean
            ' This only creates the page: unlike the Windows Runtime Frame, it raises no
            ' navigation events and never calls OnNavigatedTo.
            Content = Activator.CreateInstance(sourcePageType)
            Return True
        End Function
    End Class

    Public Class UserControl
        Inherits FrameworkElement
    End Class

    Public Class Page
        Inherits UserControl
    End Class

    Public Class Canvas
        Public Shared ReadOnly LeftProperty, TopProperty As New Object
    End Class

    Public Class TextBox
        Public Property Text As String
    End Class

    Public Class Button
        Public Event Click(sender As Object, e As RoutedEventArgs)

        Public Sub OnClick()
            RaiseEvent Click(Me, New RoutedEventArgs)
        End Sub
    End Class
End Namespace

Namespace Windows.UI.Xaml.Controls.Primitives
    Public Class Popup
        Inherits FrameworkElement
        Public IsLightDismissEnabled As Boolean
        Public Child As FrameworkElement

        Public WriteOnly Property IsOpen As Boolean
            Set(value As Boolean)
                Child.Parent = Me
                ' Opening or closing needs Child and both Canvas positions set through SetValue,
                ' or this throws; the Windows Runtime Popup allows a null child and reads unset
                ' Canvas positions as 0.
                Console.WriteLine("Popup: " & Child.GetType().Name & If(value, $" open at ({Values(Canvas.LeftProperty)}, {Values(Canvas.TopProperty)}), {Width} x {Height}", " closed"))
            End Set
        End Property
    End Class
End Namespace

Namespace Windows.UI.Popups
    Public Interface IUICommand
    End Interface

    Public Delegate Sub UICommandInvokedHandler(command As IUICommand)

    Public Class MessageDialog
        Public Content As String

        Public Sub New(content As String)
            Me.Content = content
        End Sub

        Public Function ShowAsync() As Task
            Console.WriteLine("MessageDialog: " & Content)
            ' This completes at once, whereas the Windows Runtime operation completes only when
            ' the user dismisses the dialog, and yields the chosen command.
            Return Task.CompletedTask
        End Function
    End Class
End Namespace

Namespace Windows.UI.ApplicationSettings
    Public Class SettingsPane
        Public Event CommandsRequested(sender As SettingsPane, args As SettingsPaneCommandsRequestedEventArgs)
        Friend Commands As New List(Of SettingsCommand)

        Public Shared Function GetForCurrentView() As SettingsPane
            Return Xaml.Window.Current.Pane
        End Function

        Public Shared Sub Show()
            GetForCurrentView().Open()
        End Sub

        Private Sub Open()
            Dim args As New SettingsPaneCommandsRequestedEventArgs
            RaiseEvent CommandsRequested(Me, args)
            Commands = args.Request.ApplicationCommands
            Console.WriteLine("SettingsPane: " & String.Join(" | ", Commands.Select(Function(c) c.Label)))
        End Sub
    End Class

    Public Class SettingsPaneCommandsRequestedEventArgs
        Public Request As New SettingsPaneCommandsRequest
    End Class

    Public Class SettingsPaneCommandsRequest
        Public ApplicationCommands As New List(Of SettingsCommand)
    End Class

    Public Class SettingsCommand
        Implements Popups.IUICommand
        Public Id As Object
        Public Label As String
        Public Invoked As Popups.UICommandInvokedHandler

        Public Sub New(settingsCommandId As Object, label As String, handler As Popups.UICommandInvokedHandler)
            Id = settingsCommandId
            Me.Label = label
            Invoked = handler
        End Sub
    End Class
End Namespace

Namespace Windows.System
    Public Class Launcher
        Public Shared Function LaunchUriAsync(uri As Uri) As Task(Of Boolean)
            Console.WriteLine("Launcher: " & uri.ToString())
            ' This always reports success, whereas the Windows Runtime result tells whether the
            ' URI was actually launched.
            Return Task.FromResult(True)
        End Function
    End Class
End Namespace

Namespace Windows.ApplicationModel
    Public Class SuspendingEventArgs
        Public SuspendingOperation As New SuspendingOperation
    End Class

    Public Class SuspendingOperation
        Public Function GetDeferral() As SuspendingDeferral
            Return New SuspendingDeferral
        End Function
    End Class

    Public Class SuspendingDeferral
        Public Sub Complete()
            Console.WriteLine("Suspended")
        End Sub
    End Class
End Namespace

Namespace Windows.ApplicationModel.Activation
    Public Enum ApplicationExecutionState
        NotRunning
        Running
        Terminated
    End Enum

    Public Class LaunchActivatedEventArgs
        Public PreviousExecutionState As ApplicationExecutionState
        Public Arguments As String
    End Class
End Namespace

Namespace Bing.Maps
    Public Class Location
        Public Latitude, Longitude As Double

        Public Sub New(latitude As Double, longitude As Double)
            Me.Latitude = latitude
            Me.Longitude = longitude
        End Sub
    End Class

    Public Class Map
        Public Property Credentials As String

        Public Sub SetView(center As Location, zoomLevel As Double)
            Console.WriteLine($"Map: {center.Latitude}, {center.Longitude}, zoom {zoomLevel}")
        End Sub
    End Class
End Namespace
