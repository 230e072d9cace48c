<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The launcher's jobs, run through its own form, with the settings kept in a temporary folder
''' and a browser stand-in on PATH that writes down the pages it is asked for
''' </summary>
Public Class LauncherTests
    Implements IDisposable

    ''' <summary>
    ''' Read once for the whole class, so each test's constructor puts its own folder in front of
    ''' the original PATH rather than in front of folders added by earlier tests.
    ''' </summary>
    Private Shared ReadOnly SystemPath As String = Environment.GetEnvironmentVariable("PATH")

    Private ReadOnly folder As String
    Private ReadOnly openedPages As String

    Public Sub New()
        folder = IO.Path.Combine(IO.Path.GetTempPath(), "StoreLauncherTests" & Guid.NewGuid().ToString("N"))
        ' The settings file is read back below from folder\StoreLauncher, so the launcher keeps
        ' its settings under XDG_CONFIG_HOME and each test starts with none.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", folder)

        IO.Directory.CreateDirectory(folder)
        openedPages = IO.Path.Combine(folder, "opened.txt")
        Dim browser As String = IO.Path.Combine(folder, "explorer.exe")
        ' A shell script that appends all its arguments as one line to opened.txt; pages the
        ' launcher opens are expected to show up there, which happens only when it runs a program
        ' named explorer.exe found through PATH.
        IO.File.WriteAllText(browser, "#!/bin/sh" & vbLf & "echo ""$*"" >> """ & openedPages & """" & vbLf)
        ' Waiting for chmod makes sure the script is executable before any test can click
        ' something.
        Process.Start("chmod", "+x " & browser).WaitForExit()
        ' The colon separator makes this a Unix PATH.
        Environment.SetEnvironmentVariable("PATH", folder & ":" & SystemPath)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Recursive delete removes the settings, the script and opened.txt together.
        IO.Directory.Delete(folder, True)
    End Sub

    Private Shared Function ShowLauncher() As Launcher
        Dim form As New Launcher()
        form.Show()
        ' Lets the form's load and shown handlers run, so callers see the filled-in state.
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' Polls every 50 ms for up to 20 seconds, pumping messages meanwhile; returns every recorded
    ''' line once there are at least count, or an empty array on timeout so the assertion fails
    ''' showing the expected pages.
    ''' </summary>
    Private Function WaitForOpenedPages(count As Integer) As String()
        Dim waited As Stopwatch = Stopwatch.StartNew()
        Do While waited.Elapsed.TotalSeconds < 20
            Application.DoEvents()
            If IO.File.Exists(openedPages) AndAlso IO.File.ReadAllLines(openedPages).Length >= count Then
                Return IO.File.ReadAllLines(openedPages)
            End If
            Threading.Thread.Sleep(50)
        Loop
        Return New String() {}
    End Function

    Private Shared Sub Click(control As Control, handler As String, args As EventArgs)
        ' Calls the control's non-public On… method, raising the event as a real click would; a
        ' wrong handler name makes GetMethod return Nothing and the call throw.
        control.GetType().GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {args})
    End Sub

    <Fact>
    Public Sub StartShowsTheLauncherWithItsArt()
        Using form As Launcher = ShowLauncher()
            Assert.True(form.Visible)
            Assert.NotNull(form.PictureBox1.Image)
            Assert.NotNull(form.pbWait.Image)
            Assert.NotNull(form.Icon)
            Assert.Equal("Launcher 7", form.lblVersion.Text)
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ClosingRemembersTheUserForTheNextStart()
        Using form As Launcher = ShowLauncher()
            form.txtUsername.Text = "alice01"
            form.txtPassword.Text = "p<&>ss"
            form.chkAgree.Checked = True
            form.Close()
        End Using
        Dim saved As String = IO.File.ReadAllText(IO.Path.Combine(folder, "StoreLauncher", WebCodeStoreLauncher.SETTINGS_FILE))
        ' Escape turns the password into p&lt;&amp;&gt;ss, so this checks that the password is not
        ' written as plain XML-escaped text.
        Assert.DoesNotContain(Security.SecurityElement.Escape("p<&>ss"), saved)
        Using form As Launcher = ShowLauncher()
            Assert.Equal("alice01", form.txtUsername.Text)
            Assert.Equal("p<&>ss", form.txtPassword.Text)
            Assert.True(form.chkAgree.Checked)
            ' Unchecking is saved as well, as the third start shows.
            form.chkAgree.Checked = False
            form.Close()
        End Using
        Using form As Launcher = ShowLauncher()
            Assert.False(form.chkAgree.Checked)
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AgreementGatesTheLoginButton()
        Using form As Launcher = ShowLauncher()
            form.txtUsername.Text = "alice01"
            form.txtPassword.Text = "secret"
            Assert.False(form.btnLogin.Enabled)
            form.chkAgree.Checked = True
            Assert.True(form.btnLogin.Enabled)
            ' The button's text colour follows the checkbox too: White when enabled, DarkGray when
            ' not.
            Assert.Equal(Color.White, form.btnLogin.ForeColor)
            form.chkAgree.Checked = False
            Assert.False(form.btnLogin.Enabled)
            Assert.Equal(Color.DarkGray, form.btnLogin.ForeColor)
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub UsernameMustBeAlphanumeric()
        Dim wb As New WebCodeStoreLauncher()
        Assert.True(wb.IsAlphaNumeric("Alice01"))
        Assert.False(wb.IsAlphaNumeric("alice 01"))
        Assert.False(wb.IsAlphaNumeric("alice.01"))
    End Sub

    <Fact>
    Public Sub UpdateCheckShowsTheLinkToTheUpdateForAnotherVersion()
        Using store As New FakeStore()
            ' The info file offers v8 while the form shows Launcher 7, so the update link must
            ' appear.
            store.LauncherInfo = "lversion=v8" & vbCrLf & "lreleasedate=2026-12-01" & vbCrLf &
                "lupdateurl=http://127.0.0.1:8766/StoreLauncher.zip" & vbCrLf & "llaunchurl="
            Using form As Launcher = ShowLauncher()
                Assert.True(form.lblUpdateMsg.Visible)
                Click(form.lblUpdateMsg, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(form.lblUpdateMsg.Links(0)))
                Assert.Equal({"http://127.0.0.1:8766/StoreLauncher.zip"}, WaitForOpenedPages(1))
                form.Close()
            End Using

            ' V7 differs from v7 only in case, yet the link stays hidden, so the version
            ' comparison ignores case.
            store.LauncherInfo = store.LauncherInfo.Replace("v8", "V7")
            Using form As Launcher = ShowLauncher()
                Assert.False(form.lblUpdateMsg.Visible)
                form.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LoginPostsToTheInfoFilesURLAndOpensTheTokenPage()
        Using store As New FakeStore()
            store.LauncherInfo = "lversion=v7" & vbCrLf & "lreleasedate=" & vbCrLf & "lupdateurl=" & vbCrLf &
                "llaunchurl=http://127.0.0.1:8766/store/login"
            ' The leading space and trailing CR LF are absent from the opened URL, so the token is
            ' trimmed.
            store.LoginAnswer = " LOGIN_t0k3n" & vbCrLf
            Using form As Launcher = ShowLauncher()
                form.txtUsername.Text = "alice01"
                form.txtPassword.Text = "secret"
                form.chkAgree.Checked = True
                form.btnLogin.PerformClick()
                ' The form posts to llaunchurl's path but opens the token page on the fixed store
                ' host.
                Assert.Equal({"https://wholesale.store.example/hp/login/LoginExternal.jsp?ltoken=LOGIN_t0k3n"}, WaitForOpenedPages(1))
                Assert.Equal("/store/login", store.LoginPath)
                ' Username and password travel Base64-encoded and then URL-encoded, "=" becoming
                ' %3d; the case of the hex digits may vary, hence the case-insensitive match.
                Assert.Contains("u=YWxpY2UwMQ%3d%3d&p=c2VjcmV0", store.LoginBody, StringComparison.OrdinalIgnoreCase)
                form.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LoginWithoutATokenOrAServerGivesNoToken()
        Dim wb As New WebCodeStoreLauncher()
        ' Sets the login URL directly, without reading any launcher info.
        wb.SetLoginURLForStoreAlternate("http://127.0.0.1:8766/store/login")
        Using store As New FakeStore()
            store.LoginAnswer = "ERROR: unknown username or password"
            Assert.DoesNotContain("LOGIN_", wb.GetLoginTokenFromStore("alice01", "wrong", "serial"))
        End Using
        ' The store was disposed and its listener closed, so the connection fails and an error
        ' text is returned instead of a token.
        Assert.StartsWith("Communication error", wb.GetLoginTokenFromStore("alice01", "secret", "serial"))
    End Sub

    <Fact>
    Public Sub TermsLinkAndLogoOpenTheirPages()
        Using form As Launcher = ShowLauncher()
            Click(form.lblAgreeLink, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(form.lblAgreeLink.Links(0)))
            Assert.Equal({"https://wholesale.store.example/hp/pages/?id=user-agreement"}, WaitForOpenedPages(1))
            Click(form.PictureBox1, "OnClick", EventArgs.Empty)
            ' WaitForOpenedPages returns the whole file, so both pages appear in the order they
            ' were opened.
            Assert.Equal({"https://wholesale.store.example/hp/pages/?id=user-agreement", "https://wholesale.store.example/hp/"}, WaitForOpenedPages(2))
            form.Close()
        End Using
    End Sub
End Class
