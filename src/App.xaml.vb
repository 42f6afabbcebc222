' Starts the app by putting a Frame in the current window and navigating it to MainPage, and hooks
' the system settings pane on every launch. When the pane asks for commands, an About entry and a
' privacy policy entry are added, and both share one invoke handler. That handler dispatches on
' the command id. About opens a right-aligned, light-dismiss Popup hosting AboutControl, while the
' privacy entry opens a web page through the system launcher.
Imports Windows.UI.ApplicationSettings
Imports Windows.UI.Popups
Imports Windows.Foundation
Imports Windows.UI
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Controls.Primitives
Imports Windows.ApplicationModel.Activation

Imports Windows.UI.Xaml.Media.Animation


''' <summary>
''' このアプリケーション固有の動作を提供します。 既定の Application クラスを補完します。
''' </summary>
NotInheritable Partial Class App
    Inherits Application

    ''' <summary>
    ''' Ids are matched in onSettingsCommand, so this one must differ from PRIVACY_POLICY, which
    ''' serves as both id and label.
    ''' </summary>
    Private Const SID_About As String = "About" ' 設定画面 このアプリについて
    Private Const SLB_About As String = "このアプリについて" ' 設定画面 このアプリについて
    Private Const PRIVACY_POLICY As String = "プライバシーポリシー"

    ''' <summary>
    ''' アプリケーションが通常の起動時に実行の準備ができたことを通知します。
    ''' </summary>
    ''' <param name="args">起動要求とプロセスの詳細を表示します。</param>
    Protected Overrides Sub OnLaunched(args As Windows.ApplicationModel.Activation.LaunchActivatedEventArgs)
        ' On first launch the window has no content, so this yields Nothing; content that is not a
        ' Frame would throw here.
        Dim rootFrame As Frame = DirectCast(Window.Current.Content, Frame)
        ' Runs on every launch, so the CommandsRequested handler can be attached more than once.
        SettingsLoad()

        ' ウィンドウに既にコンテンツが表示されている場合は、アプリケーションの初期化を繰り返さずに、
        ' ウィンドウがアクティブであることだけを確認してください
        If rootFrame Is Nothing Then
            ' ナビゲーション コンテキストとして動作するフレームを作成し、最初のページに移動します。
            rootFrame = New Frame()

            If args.PreviousExecutionState = ApplicationExecutionState.Terminated Then
            End If
            ' ウィンドウに現在のコンテンツとしてフレームを配置します
            Window.Current.Content = rootFrame
        End If

        ' A freshly created frame has no content, so navigation happens then; a failed navigation
        ' aborts the launch with an exception.
        If rootFrame.Content Is Nothing Then
            ' ナビゲーション スタックが復元されない場合は、最初のページに移動します。
            ' このとき、ページに必要なパラメーターを渡します
            If Not rootFrame.Navigate(GetType(MainPage), args.Arguments) Then
                Throw New Exception("Failed to create initial page")
            End If
        End If

        ' 現在のウィンドウがアクティブであることを確認します
        Window.Current.Activate()
    End Sub

    ''' <summary>
    ''' アプリケーションの実行が中断されたときに呼び出されます。
    ''' アプリケーションが終了されるのか、メモリの内容がそのままで再開されるのかがわからない
    ''' 状態でのアプリケーションの状態を保存するために使用されます。
    ''' </summary>
    ''' <param name="sender">中断要求の送信元。</param>
    ''' <param name="e">中断要求の詳細。</param>
    Private Sub OnSuspending(ByVal sender As Object, ByVal e As Windows.ApplicationModel.SuspendingEventArgs) Handles Me.Suspending
        ' No state is saved, so the deferral is completed at once.
        Dim deferral As Windows.ApplicationModel.SuspendingDeferral = e.SuspendingOperation.GetDeferral()
        deferral.Complete()
    End Sub

    Sub SettingsLoad()
        Dim mySettingsPane As SettingsPane = SettingsPane.GetForCurrentView()
        AddHandler mySettingsPane.CommandsRequested, AddressOf onCommandsRequested
    End Sub

    Private Sub onCommandsRequested(ByVal mySettingsPane As SettingsPane, ByVal args As SettingsPaneCommandsRequestedEventArgs)
        ' Commands are added only to an empty list, so repeated handler registrations from
        ' SettingsLoad do not produce duplicate entries.
        If args.Request.ApplicationCommands.Count = 0 Then
            Dim aboutHandler As UICommandInvokedHandler
            aboutHandler = New UICommandInvokedHandler(AddressOf onSettingsCommand)
            Dim aboutCommand As SettingsCommand
            aboutCommand = New SettingsCommand(SID_About, SLB_About, aboutHandler)
            args.Request.ApplicationCommands.Add(aboutCommand)
            Dim privacyCommand As SettingsCommand
            privacyCommand = New SettingsCommand(PRIVACY_POLICY, PRIVACY_POLICY, aboutHandler)
            args.Request.ApplicationCommands.Add(privacyCommand)
        End If
    End Sub
    ''' <summary>
    ''' このアプリについて
    ''' </summary>
    Private Sub onSettingsCommand(ByVal command As IUICommand)
        ' Only the two SettingsCommand objects built in onCommandsRequested use this handler, so
        ' the conversion from IUICommand holds.
        Dim cmd As SettingsCommand = command
        Select Case cmd.Id.ToString
            Case SID_About
                ShowAbout()
            Case PRIVACY_POLICY
                PrivacyPolicyShow()
        End Select
    End Sub


    Private Sub ShowAbout()
        Dim popupWidth As Double = 346
        Dim myPopup As Popup = New Popup()
        myPopup.IsLightDismissEnabled = True
        myPopup.Width = popupWidth
        ' Uses the full window height so the panel spans the screen vertically.
        myPopup.Height = Window.Current.Bounds.Height

        Dim control As New AboutControl
        control.Width = popupWidth
        control.Height = Window.Current.Bounds.Height

        myPopup.Child = control
        ' The left edge is window width minus panel width: a 1366-wide window gives 1020, which
        ' places the 346-wide panel flush right.
        myPopup.SetValue(Canvas.LeftProperty, (Window.Current.Bounds.Width - popupWidth))
        myPopup.SetValue(Canvas.TopProperty, 0)
        myPopup.IsOpen = True
    End Sub

    Private Async Sub PrivacyPolicyShow()
        Await Windows.System.Launcher.LaunchUriAsync(New Uri("http://privacy.example/app/privacypolicy.htm"))
    End Sub

End Class
