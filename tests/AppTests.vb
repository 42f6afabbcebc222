Imports Xunit

Public Class AppTests
    Private Const Pane As String = "SettingsPane: このアプリについて | プライバシーポリシー"

    ''' <summary>Runs the app as the program does, with these gestures on standard input; returns its output lines.</summary>
    Private Shared Function Run(ParamArray gestures As String()) As String()
        Dim output As New IO.StringWriter
        ' The host runs one launch before it reads any input, so a call with no gestures still
        ' yields one Window line.
        Console.SetIn(New IO.StringReader(String.Join(vbLf, gestures)))
        Console.SetOut(output)
        ' App.Main gets its own thread because the host installs its synchronization context on
        ' that thread, which is a per-thread setting; Join returns once standard input runs out.
        Dim host As New Threading.Thread(AddressOf NoticeOfLandPrices.App.Main)
        host.Start()
        host.Join()
        Return output.ToString().Split(vbLf, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Sub LaunchShowsMainPage()
        Assert.Equal({"Window: MainPage"}, Run())
    End Sub

    <Fact>
    Sub PaneListsTheTwoCommandsOnceAfterASecondLaunch()
        ' If the second launch subscribed to CommandsRequested again, the pane line would list
        ' each command twice.
        Assert.Equal({"Window: MainPage", "Window: MainPage", Pane}, Run("launch", "settings"))
    End Sub

    <Fact>
    Sub AboutOpensInAPopupAndBackShowsThePane()
        Assert.Equal({"Window: MainPage", Pane, "Popup: AboutControl open at (1020, 0), 346 x 768", "Popup: AboutControl closed", Pane},
                     Run("settings", "pick このアプリについて", "click backButton"))
    End Sub

    <Fact>
    Sub PrivacyPolicyGoesToTheLauncher()
        Assert.Equal("Launcher: http://privacy.example/app/privacypolicy.htm", Run("settings", "pick プライバシーポリシー").Last())
    End Sub

    <Fact>
    Sub SuspendingCompletesTheDeferral()
        Assert.Equal("Suspended", Run("suspend").Last())
    End Sub

    <Fact>
    Sub OkCentresTheMapOnThePlaceOrSaysNothingWasFound()
        ' The listener must be up before the first click on OkButton.
        LocationsService.Server.Start()
        Dim notFound = "MessageDialog: 場所が見つかりませんでした。"
        ' The last type gesture has no text, so the host sets Text to an empty string, and the
        ' service matches no place for it.
        Assert.Equal({"Window: MainPage", "Map: 43.06417, 141.34694, zoom 12", notFound, notFound},
                     Run("type searchTextBox 札幌", "click OkButton", "type searchTextBox 那覇", "click OkButton", "type searchTextBox", "click OkButton"))
    End Sub
End Class
