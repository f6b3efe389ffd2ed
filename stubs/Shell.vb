' Stand-in for the Windows shell and app model: Application.Start launches the app and takes each
' line of standard input as what the user does (the settings charm, its commands, a click, a second
' launch, a suspension), then prints what is on screen. With it stand the settings pane, the
' launcher (it prints the address where Windows would open the browser) and the suspension events.
Imports Windows.ApplicationModel
Imports Windows.ApplicationModel.Activation
Imports Windows.UI.ApplicationSettings
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls

Namespace Windows.UI.Xaml
    Partial Public Class Application
        Public Event Suspending(sender As Object, e As SuspendingEventArgs)

        Protected Overridable Sub OnLaunched(args As LaunchActivatedEventArgs)
        End Sub

        ''' <summary>
        ''' The callback gets Nothing here, where Windows passes an
        ''' ApplicationInitializationCallbackParams, and Start returns once input runs out instead
        ''' of running until the app exits.
        ''' </summary>
        Public Shared Sub Start(callback As Action(Of Object))
            Window.Current = New Window()
            callback(Nothing)
            Current.OnLaunched(New LaunchActivatedEventArgs())
            PrintScreen()
            Dim line = Console.ReadLine()
            While line IsNot Nothing
                Console.WriteLine("> " & line)
                Perform(line)
                PrintScreen()
                line = Console.ReadLine()
            End While
        End Sub

        ' Does what one line of input says the user does.
        Public Shared Sub Perform(line As String)
            Dim words = line.Split(" "c, 2)
            Dim arg = If(words.Length > 1, words(1), "")
            Select Case words(0)
                Case "settings"
                    SettingsPane.Show()
                Case "command"
                    Dim command = Window.Current.Pane.Shown.FirstOrDefault(Function(c) c.Id.ToString() = arg)
                    If command Is Nothing Then Console.WriteLine("No command " & arg) Else command.Invoked(command)
                Case "click"
                    Dim root = If(Window.Current.Popups.LastOrDefault()?.Child, Window.Current.Content)
                    Dim button = root.All().OfType(Of Button)().FirstOrDefault(Function(b) b.Name = arg OrElse Object.Equals(b.Content, arg))
                    If button Is Nothing Then Console.WriteLine("No button " & arg) Else button.PerformClick()
                Case "launch"
                    Current.OnLaunched(New LaunchActivatedEventArgs())
                Case "suspend"
                    Dim e As New SuspendingEventArgs()
                    Current.SuspendingEvent?.Invoke(Current, e)
                    Console.WriteLine("Suspending: deferral " & If(e.SuspendingOperation.Completed, "completed", "not completed"))
                Case Else
                    Console.WriteLine("Unknown: " & line)
            End Select
        End Sub

        Private Shared Sub PrintScreen()
            For Each p In Window.Current.Popups
                Console.WriteLine($"Popup Canvas.Left={p.GetValue(Canvas.LeftProperty)} Canvas.Top={p.GetValue(Canvas.TopProperty)} Width={p.Width} Height={p.Height}")
                Print(p.Child, 1)
            Next
            Console.WriteLine("Window")
            Print(Window.Current.Content, 1)
        End Sub

        Private Shared Sub Print(e As FrameworkElement, depth As Integer)
            Dim text = If(TryCast(e, TextBlock)?.Text, If(TryCast(TryCast(e, ContentControl)?.Content, String), TryCast(e, Bing.Maps.Map)?.Credentials))
            Dim state = If(e.Visibility = Visibility.Collapsed, "(Collapsed)", "")
            Console.WriteLine(Space(depth * 2) & String.Join(" ", {e.GetType().Name, e.Name, text, state}.Where(Function(s) s <> "")))
            For Each c In e.Items()
                Print(c, depth + 1)
            Next
        End Sub
    End Class
End Namespace

Namespace Windows.UI.ApplicationSettings
    Public Class SettingsPane
        Public Event CommandsRequested(sender As SettingsPane, args As SettingsPaneCommandsRequestedEventArgs)
        Friend Shown As IList(Of SettingsCommand) = {}

        Public Shared Function GetForCurrentView() As SettingsPane
            Return Window.Current.Pane
        End Function

        Public Shared Sub Show()
            Dim pane = GetForCurrentView()
            Dim args As New SettingsPaneCommandsRequestedEventArgs()
            pane.CommandsRequestedEvent?.Invoke(pane, args)
            pane.Shown = args.Request.ApplicationCommands
            Console.WriteLine("Settings")
            For Each c In pane.Shown
                Console.WriteLine($"  {c.Id}: {c.Label}")
            Next
        End Sub
    End Class

    Public Class SettingsPaneCommandsRequest
        Public ReadOnly Property ApplicationCommands As New List(Of SettingsCommand)
    End Class

    Public Class SettingsPaneCommandsRequestedEventArgs
        Public ReadOnly Property Request As New SettingsPaneCommandsRequest()
    End Class

    Public Class SettingsCommand
        Implements Popups.IUICommand
        Public Property Id As Object
        Public Property Label As String
        Friend Invoked As Popups.UICommandInvokedHandler

        Public Sub New(settingsCommandId As Object, label As String, handler As Popups.UICommandInvokedHandler)
            Id = settingsCommandId
            Me.Label = label
            Invoked = handler
        End Sub
    End Class
End Namespace

Namespace Windows.UI.Popups
    Public Interface IUICommand
    End Interface

    Public Delegate Sub UICommandInvokedHandler(command As IUICommand)
End Namespace

Namespace Windows.ApplicationModel
    Public Class SuspendingEventArgs
        Public ReadOnly Property SuspendingOperation As New SuspendingOperation()
    End Class

    Public Class SuspendingOperation
        Friend Completed As Boolean

        Public Function GetDeferral() As SuspendingDeferral
            Return New SuspendingDeferral With {.Operation = Me}
        End Function
    End Class

    Public Class SuspendingDeferral
        Friend Operation As SuspendingOperation

        Public Sub Complete()
            Operation.Completed = True
        End Sub
    End Class
End Namespace

Namespace Windows.ApplicationModel.Activation
    Public Class LaunchActivatedEventArgs
        ''' <summary>
        ''' Always empty here, while Windows fills Arguments from the launch that activated the app.
        ''' </summary>
        Public ReadOnly Property Arguments As String = ""
    End Class
End Namespace

Namespace Windows.System
    Public Class Launcher
        ''' <summary>
        ''' Always completes with True here without opening anything, while Windows gives False when
        ''' no app could be launched.
        ''' </summary>
        Public Shared Function LaunchUriAsync(uri As Uri) As Task(Of Boolean)
            Console.WriteLine("Launch " & uri.ToString())
            Return Task.FromResult(True)
        End Function
    End Class
End Namespace

Namespace Windows.UI.Core
    ''' <summary>
    ''' An empty class here, so none of the Windows dispatcher's members, such as RunAsync, exist.
    ''' </summary>
    Public Class CoreDispatcher
    End Class
End Namespace
