' Starts the app and adds "About" and privacy policy entries to the system settings pane.
' OnLaunched registers the settings handler, makes sure the window holds a Frame, and navigates
' that Frame to MainPage when it is empty. When the pane asks for commands, both entries share one
' invoked handler that dispatches on the command Id. "About" opens a right-edge Popup hosting
' AboutControl, and the privacy entry launches the policy page in the default browser.
Imports Windows.ApplicationModel
Imports Windows.ApplicationModel.Activation
Imports Windows.UI.Popups
Imports Windows.UI.ApplicationSettings
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports System.Runtime.InteropServices.WindowsRuntime
Imports Windows.UI.Xaml.Controls.Primitives

' Application はクラス Application.xaml.vb で宣言されています。

''' <summary>
''' シングルトン アプリケーション オブジェクトを初期化します。これは、実行される作成したコードの
''' 最初の行であり、main() または WinMain() と論理的に等価です。
''' </summary>
NotInheritable Partial Class App
    Inherits Application
    Private Const SID_About As String = "About"
    Private Const SLB_About As String = "このアプリについて"
    Private Const PRIVACY_POLICY As String = "プライバシーポリシー"
    Public Sub New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' アプリケーションが通常の方法でエンド ユーザーによって起動されたときに呼び出されます。
    '''他のエントリ ポイントは、アプリケーションが起動されたときに呼び出されます。
    '''たとえば、サーチ結果を表示するために起動する場合など。
    ''' </summary>
    ''' <param name="args">アプリケーションの起動に関する情報。</param>
    Protected Overrides Sub OnLaunched(args As LaunchActivatedEventArgs)

        Dim rootFrame As Frame = DirectCast(Window.Current.Content, Frame)
        ' This runs on every launch, so each activation adds another CommandsRequested
        ' subscription; the Count check in onCommandsRequested keeps extra handlers from adding
        ' the entries twice.
        SettingsLoad()
        ' ウィンドウがもう内容を持っていない場合、ナビゲーション コンテキストとして機能する Frame を
        ' 作成し、それを現在のウィンドウのコンテンツとして設定します
        If rootFrame Is Nothing Then
            ' Frame を作成して、キーとしてアプリケーションのページを提供する必要中断データに.
            rootFrame = New Frame()

            ' フレームを現在のウィンドウに配置する
            Window.Current.Content = rootFrame
        End If

        If rootFrame.Content Is Nothing Then
            ' ナビゲーションのスタックが復元されない場合、最初のページに移動します。
            ' その新しいページとナビゲーションによる必要な情報をパラメーターとして構成
            ' 履歴を新しいページに渡す CommandParameter プロパティを使用します
            If Not rootFrame.Navigate(GetType(MainPage), args.Arguments) Then
                ' Navigate returns False when the page cannot be created, and launch stops here
                ' instead of activating an empty window.
                Throw New Exception("Failed to create initial page")
            End If
        End If
        ' 現在のウィンドウをアクティブ化する
        Window.Current.Activate()
    End Sub

    ''' <summary>
    ''' アプリケーションの実行が中断されたときに呼び出されます。
    ''' アプリケーションは、アプリケーションが再開されるのかどうかがわからないままメモリ内容を
    ''' そのままにして終了されるものとして中断されます。
    ''' </summary>
    ''' <param name="sender">中断要求の送信元。</param>
    ''' <param name="e">中断要求の詳細を表示するための関数パラメーター。</param>
    Private Sub OnSuspending(sender As Object, e As SuspendingEventArgs) Handles Me.Suspending
        ' No state is saved on suspension, so the deferral is completed at once.
        Dim deferral = e.SuspendingOperation.GetDeferral()
        deferral.Complete()
    End Sub
#Region "設定メソッド"
    Public Sub SettingsLoad()
        Dim settings = SettingsPane.GetForCurrentView()
        AddHandler settings.CommandsRequested, AddressOf Me.onCommandsRequested
    End Sub

    Private Sub onCommandsRequested(mySettingsPane As SettingsPane, args As SettingsPaneCommandsRequestedEventArgs)
        If (args.Request.ApplicationCommands.Count = 0) Then
            Dim helpSettings As SettingsCommand
            Dim mySettingsHandler As UICommandInvokedHandler = New UICommandInvokedHandler(AddressOf onSettingsCommand)
            helpSettings = New SettingsCommand(SID_About, SLB_About, mySettingsHandler)
            args.Request.ApplicationCommands.Add(helpSettings)
            ' Id and label are the same text, and onSettingsCommand matches on that Id.
            Dim privacySettings = New SettingsCommand(PRIVACY_POLICY, PRIVACY_POLICY, mySettingsHandler)
            args.Request.ApplicationCommands.Add(privacySettings)
        End If
    End Sub

    Private Sub onSettingsCommand(command As Windows.UI.Popups.IUICommand)
        Dim mySettingsCommand = CType(command, SettingsCommand)
        ' Ids are compared with the same constants used to build the commands; an Id matching
        ' neither case does nothing.
        Select Case mySettingsCommand.Id.ToString
            Case SID_About
                ShowAbout()
            Case PRIVACY_POLICY
                PrivacyPolicyShow()
        End Select
    End Sub

    ''' <summary>
    ''' Called both from the settings handler and from AboutControl's link; callers cannot await an
    ''' Async Sub, so they return before the launch finishes.
    ''' </summary>
    Friend Async Sub PrivacyPolicyShow()
        Await Windows.System.Launcher.LaunchUriAsync(New Uri("http://www.privacy-host.example/app/privacypolicy.htm"))
    End Sub
    Private Sub ShowAbout()
        ' The popup and the control share this width, and the popup is placed flush with the right
        ' edge: a 1366-wide window gives Left = 1366 - 346 = 1020.
        Dim width As Double = 346
        Dim myControlPopup = New Popup()
        ' Tapping outside the popup closes it without using the back button.
        myControlPopup.IsLightDismissEnabled = True
        myControlPopup.Width = width
        myControlPopup.Height = Window.Current.Bounds.Height

        Dim mySettingsPopup = New AboutControl()
        mySettingsPopup.Width = width
        ' The height is read once when the flyout opens, so the flyout does not follow later
        ' window resizes.
        mySettingsPopup.Height = Window.Current.Bounds.Height

        myControlPopup.Child = mySettingsPopup
        myControlPopup.SetValue(Canvas.LeftProperty, Window.Current.Bounds.Width - width)
        myControlPopup.SetValue(Canvas.TopProperty, 0)
        myControlPopup.IsOpen = True
    End Sub
#End Region
End Class
