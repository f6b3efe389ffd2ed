Imports System.IO
Imports JapaneseCastle
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Xunit

' Runs the app as its users do: through its entry point, with the console redirected.
Public Class AppTests
    ''' <summary>
    ''' Runs the app's Main to completion on the given input and returns all that was printed;
    ''' Window.Current and Application.Current stay set afterwards, so tests can inspect them or go
    ''' on with Application.Perform.
    ''' </summary>
    Private Shared Function Run(ParamArray lines As String()) As String
        Dim output As New StringWriter()
        ' With no lines the reader is empty, so Start prints only the screen after the first
        ' launch and then returns.
        Console.SetIn(New StringReader(String.Join(vbLf, lines)))
        Console.SetOut(output)
        GetType(MainPage).Assembly.EntryPoint.Invoke(Nothing, Nothing)
        Return output.ToString()
    End Function

    ' What was printed from the last time the line was read.
    Private Shared Function After(output As String, line As String) As String
        ' LastIndexOf picks the last echo of the line; a line that was never echoed gives -1,
        ' which Substring rejects with an exception.
        Return output.Substring(output.LastIndexOf("> " & line))
    End Function

    Private Shared Function Page() As MainPage
        ' Expects the window's content to be a Frame that holds a MainPage; otherwise a cast
        ' throws.
        Return CType(CType(Window.Current.Content, Frame).Content, MainPage)
    End Function

    <Fact>
    Public Sub LaunchShowsTheMapPageAndASecondLaunchKeepsIt()
        Dim output = Run()
        Assert.Contains("    MainPage", output)
        Assert.Contains("Map myMap YOUR_BING_MAPS_KEY", output)
        Assert.Contains("Frame myFrame (Collapsed)", output)
        Assert.Contains("Button backButton", output)
        Dim first = Page()
        Application.Perform("launch")
        Assert.Same(first, Page())
    End Sub

    <Fact>
    Public Sub SettingsListsEachCommandOnceAlsoAfterASecondLaunch()
        ' The second launch runs first, so the list is the one shown after two OnLaunched calls,
        ' and Single fails if any command appears twice.
        Dim lines = After(Run("launch", "settings"), "settings").Split(vbLf)
        Assert.Single(lines, "  About: このアプリについて")
        Assert.Single(lines, "  プライバシーポリシー: プライバシーポリシー")
    End Sub

    <Fact>
    Public Sub AboutOpensItsFlyoutAtTheRightEdge()
        Dim output = After(Run("settings", "command About"), "command About")
        ' 1020 is the window width 1366 minus the flyout width 346, and the height equals the
        ' window's 768.
        Assert.Contains("Popup Canvas.Left=1020 Canvas.Top=0 Width=346 Height=768" & vbLf & "  AboutControl", output)
        Assert.Contains("TextBlock pageTitle このアプリについて", output)
    End Sub

    <Fact>
    Public Sub FlyoutBackButtonClosesItAndShowsTheSettingsAgain()
        Dim output = After(Run("settings", "command About", "click backButton"), "click backButton")
        ' Only the text printed after the click is checked, so no Popup line means the flyout was
        ' closed.
        Assert.DoesNotContain("Popup", output)
        Assert.Contains("  About: このアプリについて", output)
    End Sub

    <Fact>
    Public Sub PrivacyPolicyOpensFromTheSettingsPaneAndTheAboutFlyout()
        Const Launch = "Launch http://www.privacy-host.example/app/privacypolicy.htm"
        Assert.Contains(Launch, Run("settings", "command プライバシーポリシー"))
        Assert.Contains(Launch, Run("settings", "command About", "click プライバシーポリシー"))
    End Sub

    <Fact>
    Public Sub MainPageBackButtonCollapsesTheOverlayFrame()
        Run()
        Dim overlay = CType(Page().FindName("myFrame"), FrameworkElement)
        ' Made visible by hand first, since after launch the frame is collapsed.
        overlay.Visibility = Visibility.Visible
        Application.Perform("click backButton")
        Assert.Equal(Visibility.Collapsed, overlay.Visibility)
    End Sub

    <Fact>
    Public Sub SuspendCompletesTheDeferral()
        Assert.Contains("Suspending: deferral completed", Run("suspend"))
    End Sub

    <Fact>
    Public Sub ReloadRestoresTheLayoutFromItsXaml()
        Dim about As New AboutControl()
        ' FindName returns Object, so Text is set here through a late-bound call.
        about.FindName("pageTitle").Text = ""
        about.Reload()
        Assert.Equal("このアプリについて", CType(about.FindName("pageTitle"), TextBlock).Text)
    End Sub
End Class
