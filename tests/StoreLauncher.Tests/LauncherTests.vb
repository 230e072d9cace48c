<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The launcher's jobs, run through its own form, with the settings kept in a temporary folder
''' </summary>
Public Class LauncherTests

    Public Sub New()
        Dim configHome As String = IO.Path.Combine(IO.Path.GetTempPath(), "StoreLauncherTests" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", configHome)
    End Sub

    Private Shared Function ShowLauncher() As Launcher
        Dim form As New Launcher()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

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
        Using form As Launcher = ShowLauncher()
            Assert.Equal("alice01", form.txtUsername.Text)
            Assert.Equal("p<&>ss", form.txtPassword.Text)
            Assert.True(form.chkAgree.Checked)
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
End Class
