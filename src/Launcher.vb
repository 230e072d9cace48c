Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' The store login launcher form
''' </summary>
Public Class Launcher

    ''' <summary>
    ''' The serial key set by the launcher
    ''' </summary>
    Private _serialkey As String = ""

    ''' <summary>
    ''' The store login token fetched from the store to create the secured URL
    ''' </summary>
    Private _storelogintoken As String = ""

    ''' <summary>
    ''' An instance of the launcher web and settings helper
    ''' </summary>
    Private wb As WebCodeStoreLauncher = New WebCodeStoreLauncher()


    ''' <summary>
    ''' Tracking variable for web configuration
    ''' </summary>
    Private _loginConfigChecked As Boolean = False

    ''' <summary>
    ''' A variable to store the update URL from the launcher website configuration file
    ''' </summary>
    Private _loginConfigUpdateURL As String = ""

    ''' <summary>
    ''' The Login Button background disabled color
    ''' </summary>
    Private _loginBackColor As Color = Color.Gainsboro

    ''' <summary>
    ''' The Login Button foreground (Text) disabled color
    ''' </summary>
    Private _loginForeColor As Color = Color.DarkGray

    ''' <summary>
    ''' The Login Button background enabled color
    ''' </summary>
    Private _loginBackColorEnabled As Color = Color.FromArgb(17, 58, 138)

    ''' <summary>
    ''' The Login Button foreground (Text) enabled color
    ''' </summary>
    Private _loginForeColorEnabled As Color = Color.White

    ''' <summary>
    ''' Launcher load event
    ''' Sets up the default UI element visibility
    ''' Initializes the settings file and populates the saved values in the UI
    ''' Fetches the system serial key and checks the web configuration for the launcher
    ''' </summary>
    ''' <param name="sender">The form load event sender</param>
    ''' <param name="e">The form load event arguments</param>
    Private Sub Launcher_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.lblUpdateMsg.Visible = False


        'If the settings file exists then fetch the saved credentials
        wb.InitSettingsFile()
        Dim settings As Hashtable = wb.GetSettingsData()
        If (Not String.IsNullOrEmpty(settings.Item("username"))) Then
            Me.txtUsername.Text = settings.Item("username")
        End If
        If (Not String.IsNullOrEmpty(settings.Item("password"))) Then
            Me.txtPassword.Text = settings.Item("password")
        End If
        If (Not String.IsNullOrEmpty(settings.Item("agreed"))) Then
            Me.chkAgree.Checked = True
        End If

        'Reset the login token and fetch the system serial key
        _storelogintoken = ""
        _serialkey = wb.GetSystemSerialKey()

        'Check web configuration for the launcher
        CheckConfigForLauncher()

    End Sub

    ''' <summary>
    ''' Handles the DALVAVIK main login button click event
    ''' Starts the asynchronous background login process after validating the entered username and password
    ''' </summary>
    ''' <param name="sender">The Login button click event sender</param>
    ''' <param name="e">The Login button click event argument</param>
    Private Sub btnLogin_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnLogin.Click
        _storelogintoken = ""

        'Validate the input for Username
        If (String.IsNullOrEmpty(Me.txtUsername.Text)) Then
            MessageBox.Show("Please enter a username", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtUsername.Focus()
            Exit Sub
        End If
        Dim username = Me.txtUsername.Text.Trim()
        If (username.Length = 0) Then
            MessageBox.Show("Please enter a username", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtUsername.Focus()
            Exit Sub
        End If
        If (username.Length > 20) Then
            MessageBox.Show("Username must be less than 20 characters", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtUsername.Focus()
            Me.txtUsername.SelectAll()
            Exit Sub
        End If
        If (Not wb.IsAlphaNumeric(username)) Then
            MessageBox.Show("Please enter an alphanumeric username only", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtUsername.Focus()
            Me.txtUsername.SelectAll()
            Exit Sub
        End If

        'Validate the input for Password
        If (String.IsNullOrEmpty(Me.txtPassword.Text)) Then
            MessageBox.Show("Please enter a password", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtPassword.Focus()
            Exit Sub
        End If
        Dim password = Me.txtPassword.Text.Trim()
        If (password.Length = 0) Then
            MessageBox.Show("Please enter a password", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtPassword.Focus()
            Exit Sub
        End If
        If (password.Length > 20) Then
            MessageBox.Show("Password must be less than 20 characters", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtPassword.Focus()
            Me.txtPassword.SelectAll()
            Exit Sub
        End If

        'Reaching this far without error means validation is successful
        'Start the store login background process
        pbWait.Visible = True
        If (Not StoreLoginWorker.IsBusy) Then
            StoreLoginWorker.RunWorkerAsync({username, password})
        End If


    End Sub

    ''' <summary>
    ''' Handles the store login validation and the calling of the store login web-service to obtain a store login token
    ''' The store login token is required to be able to complete the secured URL to access the store
    ''' </summary>
    ''' <param name="sender">The BackgroundWorker sender</param>
    ''' <param name="e">The BackgroundWorker event argument</param>
    Private Sub StoreLoginAttempt_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles StoreLoginWorker.DoWork
        Try
            'Security Point: This clears the login token
            _storelogintoken = ""

            Dim username As String = e.Argument(0)
            Dim password As String = e.Argument(1)
            Dim loginToken As String = wb.GetLoginTokenFromStore(username, password, _serialkey)

            If (String.IsNullOrEmpty(loginToken)) Then
                e.Result = "Communication Error: Login Token not found"
                Exit Sub
            End If
            If (Not loginToken.Contains("LOGIN_")) Then
                e.Result = "Communication Error: Unable to fetch Login Token"
                Exit Sub
            End If

            'Store the login token on validation, to be used to complete the secured URL for login
            _storelogintoken = loginToken


        Catch ex As Exception
            e.Result = "Communication Error: " + ex.Message
        End Try
    End Sub

    Private Sub StoreLoginAttempt_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles StoreLoginWorker.RunWorkerCompleted
        pbWait.Visible = False

        'Show the error that the login attempt ended with
        If (e.Result IsNot Nothing) Then
            MessageBox.Show(e.Result, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        'The login token validation was successful and a store login token has been obtained
        If (Not String.IsNullOrEmpty(_storelogintoken)) Then
            'Create the login token URL with the auth token and launch in the browser
            Dim authUrl As String = "https://wholesale.store.example/hp/login/LoginExternal.jsp?ltoken=" + _storelogintoken
            wb.OpenLinkInBrowser(authUrl)
        End If

    End Sub

    ''' <summary>
    ''' Gets the URLs of the latest released launcher from the online web server
    ''' </summary>
    ''' <returns>WebStoreLauncherConfig object containing the latest URLs</returns>
    Private Function GetWebStoreLauncherConfigInfo() As WebStoreLauncherConfig

        Dim lncfg As WebStoreLauncherConfig = New WebStoreLauncherConfig()

        Dim config As String = WebCodeStoreLauncher.WRequest(ConfigurationManager.AppSettings("LauncherInfoURL"), "GET", "")
        Try
            If (Not String.IsNullOrEmpty(config)) Then
                Dim cfg As String() = config.Split(vbNewLine)
                If (cfg.Length >= 4) Then
                    Dim idx As Integer = 0
                    Dim line As String = ""

                    'Updater: Launcher version
                    line = cfg(idx)
                    If (line.Contains("lversion")) Then
                        lncfg.lversion = line.Replace("lversion=", "").Trim()
                    End If
                    idx = idx + 1

                    'Updater: Release date
                    line = cfg(idx)
                    If (line.Contains("lreleasedate")) Then
                        lncfg.lreleasedate = line.Replace("lreleasedate=", "").Trim()
                    End If
                    idx = idx + 1

                    'Updater: Update URl for fetching latest release app
                    line = cfg(idx)
                    If (line.Contains("lupdateurl")) Then
                        lncfg.lupdateurl = line.Replace("lupdateurl=", "").Trim()
                    End If
                    idx = idx + 1

                    'Updater: Login/Launch URL for the Store app
                    line = cfg(idx)
                    If (line.Contains("llaunchurl")) Then
                        lncfg.llaunchurl = line.Replace("llaunchurl=", "").Trim()
                    End If
                    idx = idx + 1
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Failed to fetch latest configuration info:" + ex.Message)
        End Try

        Return lncfg
    End Function

    ''' <summary>
    ''' Check the web configuration file for settings for the native launcher
    ''' </summary>
    Private Sub CheckConfigForLauncher()
        If (Not _loginConfigChecked) Then
            Try
                Dim lncfg As WebStoreLauncherConfig = GetWebStoreLauncherConfigInfo()

                'Set the update URL
                Dim configUpdateURL As String = lncfg.lupdateurl
                If (Not String.IsNullOrEmpty(configUpdateURL)) Then
                    _loginConfigUpdateURL = configUpdateURL
                End If

                'Check if update message needs to be shown
                Dim configVersion As String = lncfg.lversion
                If (Not String.IsNullOrEmpty(configVersion)) Then
                    If (Not configVersion.ToLower().Equals(wb.GetLauncherVersion().ToLower())) Then
                        ShowUpdateLabelMessage()
                    End If
                End If

                'Set the store launch URL
                Dim launcherURL As String = lncfg.llaunchurl
                If (Not String.IsNullOrEmpty(launcherURL)) Then
                    'set the store launch login URL
                    wb.SetLoginURLForStoreAlternate(launcherURL)
                End If

                _loginConfigChecked = True
            Catch ex As Exception
                MessageBox.Show("Config exception :" + ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Update label click event to open the update url in a browser
    ''' </summary>
    ''' <param name="sender">Update label click event sender</param>
    ''' <param name="e">Update label click event arguments</param>
    Private Sub lblUpdateMsg_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblUpdateMsg.LinkClicked
        If (Not String.IsNullOrEmpty(_loginConfigUpdateURL)) Then
            wb.OpenLinkInBrowser(_loginConfigUpdateURL)
        Else
            wb.OpenLinkInBrowser("https://wholesale.store.example/hp/")
        End If
    End Sub

    ''' <summary>
    ''' Launcher can invoke this method to show an update message in the launcher if there is an update for the launcher
    ''' </summary>
    Public Sub ShowUpdateLabelMessage()
        Me.lblUpdateMsg.Visible = True
    End Sub

    ''' <summary>
    ''' Launcher formclosing event handler
    ''' Calls the settings file update method during closing so that the latest username, password values and whether the chk eula value is saved
    ''' </summary>
    ''' <param name="sender">Formclosing event sender</param>
    ''' <param name="e">Formclosing event arguments</param>
    Private Sub Launcher_Closing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim agreeVal As String = ""
        If (Me.chkAgree.Checked) Then
            agreeVal = "set"
        End If
        wb.SaveSettingsData(Me.txtUsername.Text, Me.txtPassword.Text, agreeVal)
    End Sub

    ''' <summary>
    ''' Image link label click event handler (no action)
    ''' </summary>
    ''' <param name="sender">On click sender</param>
    ''' <param name="e">On click event arguments</param>
    Private Sub lnklblBRATEDOR_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
    End Sub

    ''' <summary>
    ''' Launcher header image click event handler
    ''' </summary>
    ''' <param name="sender">Image click event sender</param>
    ''' <param name="e">Image click event arguments</param>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        wb.OpenLinkInBrowser("https://wholesale.store.example/hp/")
    End Sub


    ''' <summary>
    ''' Enable/Disable the login transition effect when the agree checkbox state changes
    ''' </summary>
    ''' <param name="sender">CheckBox Checked state changed event sender</param>
    ''' <param name="e">CheckBox Checked state changed event argument</param>
    Private Sub chkAgree_CheckedChanged(sender As Object, e As EventArgs) Handles chkAgree.CheckedChanged
        If (Me.chkAgree.Checked) Then
            Me.btnLogin.Enabled = True
        Else
            Me.btnLogin.Enabled = False
        End If
        updateLoginButtonBackgroundColor()
    End Sub

    ''' <summary>
    ''' Launch the dalvavik terms and conditions
    ''' </summary>
    ''' <param name="sender">Link clicked sender</param>
    ''' <param name="e">Link clicked arguments</param>
    Private Sub lnkAgree_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblAgreeLink.LinkClicked
        wb.OpenLinkInBrowser("https://wholesale.store.example/hp/pages/?id=user-agreement")
    End Sub

    ''' <summary>
    ''' Enable/Disable the login transition effect base on the entered username and password strings
    ''' If (UserId and Password Filled.. And Agreed) = login button active 
    ''' else login button inactive
    ''' </summary>
    ''' <param name="sender">TextChanged event sender</param>
    ''' <param name="e">TextChanged event arguments</param>
    Private Sub txtPassword_TextChanged(sender As Object, e As EventArgs) Handles txtPassword.TextChanged
        updateLoginButtonBackgroundColor()
    End Sub


    ''' <summary>
    ''' Enable/Disable the login transition effect base on the entered username and password strings
    ''' If (UserId and Password Filled.. And Agreed) = login button active 
    ''' else login button inactive
    ''' </summary>
    ''' <param name="sender">TextChanged event sender</param>
    ''' <param name="e">TextChanged event arguments</param>
    Private Sub txtUsername_TextChanged(sender As Object, e As EventArgs) Handles txtUsername.TextChanged
        updateLoginButtonBackgroundColor()
    End Sub

    ''' <summary>
    ''' Controls the login button background color change
    ''' </summary>
    Private Sub updateLoginButtonBackgroundColor()

        If (String.IsNullOrEmpty(Me.txtUsername.Text) Or String.IsNullOrEmpty(Me.txtPassword.Text)) Then
            Me.btnLogin.BackColor = _loginBackColor
            Me.btnLogin.ForeColor = _loginForeColor
            Exit Sub
        End If

        If (Me.chkAgree.Checked) Then
            Me.btnLogin.BackColor = _loginBackColorEnabled
            Me.btnLogin.ForeColor = _loginForeColorEnabled
        Else
            Me.btnLogin.BackColor = _loginBackColor
            Me.btnLogin.ForeColor = _loginForeColor
        End If

    End Sub

    ''' <summary>
    '''     Class containing the web configuration settings for the launcher info
    ''' </summary>
    Public Class WebStoreLauncherConfig
        ''' <summary>
        '''The Launcher Version
        ''' </summary>
        Public lversion As String = ""
        ''' <summary>
        '''The Launcher Release date
        ''' </summary>
        Public lreleasedate As String = ""
        ''' <summary>
        '''The Launcher Latest Version Update File URL
        ''' </summary>
        Public lupdateurl As String = ""
        ''' <summary>
        ''' The Store Launch/Login URL
        ''' </summary>
        Public llaunchurl As String = ""
    End Class

End Class
