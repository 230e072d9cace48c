Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml.XPath

''' <summary>
''' Keeps a per-user settings file of store login details and exchanges those details with the store
''' over HTTPS for a login token. InitSettingsFile creates the folder and an empty XML skeleton.
''' GetSettingsData reads the file into a Hashtable with defaults and a machine-derived serial, and
''' SaveSettingsData rewrites the whole file with the password protected for the current Windows
''' user. GetLoginTokenFromStore posts the credentials, the serial and the launcher version to the
''' login URL, which SetLoginURLForStoreAlternate can replace through the StoreLoginURL_Alternate
''' field. Network failures come back as message strings rather than exceptions, and the remaining
''' helpers hash text, test strings, open links and check the Windows version.
''' </summary>
Public Class WebCodeStoreLauncher
    Public Const STORE_NAME As String = "Northwind Motor Supply"
    Public Const SETTINGS_FILE As String = "hdapsettings.xml"
    Public Const LAUNCHER_VERSION As String = "v7"

    Public Const URL_ESTOREHOME As String = "https://wholesale.shop.example/hp/"
    Public Const URL_ESTORELOGIN As String = "https://wholesale.shop.example/hp/login/LoginExternal.jsp"
    Public Const URL_ESTORETERMSCONDITIONS As String = "https://wholesale.shop.example/hp/pages/?id=user-agreement"
    Public Const URL_ESTORECONFIGINFODATAFILE As String = "https://launcher.vendor.example/launcherinfo.dat"

    ''' <summary>
    ''' Empty means no override, and GetLoginURLForStore then falls back to URL_ESTORELOGIN.
    ''' </summary>
    Public StoreLoginURL_Alternate As String = ""

    ''' <summary>
    ''' The three values are joined with no separator and hashed, so the key changes when the user
    ''' name, machine name or reported OS version text changes.
    ''' </summary>
    Public Function GetSystemSerialKey() As String
        Dim s As New Text.StringBuilder
        s.Append(Environment.UserName)
        s.Append(Environment.OSVersion.ToString())
        s.Append(Environment.MachineName)
        Return GetSHA1Hash(s.ToString())
    End Function

    ''' <summary>
    ''' The skeleton is written only when the file is absent, so existing settings survive repeated
    ''' calls; SaveSettingsData relies on the folder made here.
    ''' </summary>
    Public Sub InitSettingsFile()
        Dim ff As String = GetSettingsFileFolder()
        If Not Directory.Exists(ff) Then Directory.CreateDirectory(ff)
        Dim settingsfile As String = ff & "/" & SETTINGS_FILE
        If Not File.Exists(settingsfile) Then
            File.WriteAllText(settingsfile, "<userdata><username></username><password></password><agreed></agreed></userdata>")
        End If
    End Sub

    ''' <summary>
    ''' Every key is always present, so callers can index without checking; a missing file, missing
    ''' element or empty element leaves the default empty string.
    ''' </summary>
    Public Function GetSettingsData() As Collections.Hashtable
        Dim settingsData As New Collections.Hashtable

        settingsData.Add("username", "")
        settingsData.Add("password", "")
        settingsData.Add("agreed", "")

        ' The serial is computed on each call and is never read from or written to the file.
        settingsData.Add("serial", GetSystemSerialKey())

        Dim ff As String = GetSettingsFileFolder()
        Dim settingsfile As String = ff & "/" & SETTINGS_FILE

        If Not File.Exists(settingsfile) Then Return settingsData

        Dim oXPathDocument = New XPathDocument(settingsfile)
        Dim oXPathNavigator = oXPathDocument.CreateNavigator()

        Dim xpathnode_it As XPathNodeIterator

        xpathnode_it = oXPathNavigator.[Select]("/userdata/username")
        If xpathnode_it.MoveNext Then
            Dim username As String = xpathnode_it.Current.Value
            If Not String.IsNullOrEmpty(username) Then
                ' Hashtable.Add throws on an existing key, so each default is removed before the
                ' file value is added.
                settingsData.Remove("username")
                settingsData.Add("username", username)
            End If
        End If

        xpathnode_it = oXPathNavigator.[Select]("/userdata/password")
        If xpathnode_it.MoveNext Then
            Dim pwd As String = xpathnode_it.Current.Value
            If Not String.IsNullOrEmpty(pwd) Then
                settingsData.Remove("password")
                Try
                    ' This reverses the Base64 and user-scoped protection done in
                    ' SaveSettingsData, so only the same Windows user can unprotect it; any
                    ' failure leaves pwd as the raw stored text.
                    pwd = Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(pwd), Nothing, DataProtectionScope.CurrentUser))
                Catch ex As Exception
                    'A password that an earlier launcher saved in plain text is read as it is, and saved protected at closing
                End Try
                settingsData.Add("password", pwd)
            End If
        End If

        xpathnode_it = oXPathNavigator.[Select]("/userdata/agreed")
        If xpathnode_it.MoveNext Then
            Dim agreed As String = xpathnode_it.Current.Value
            If Not String.IsNullOrEmpty(agreed) Then
                settingsData.Remove("agreed")
                settingsData.Add("agreed", agreed)
            End If
        End If

        Return settingsData
    End Function

    ''' <summary>
    ''' The whole file is rewritten, so all three values must be passed even when only one changes.
    ''' </summary>
    Public Sub SaveSettingsData(u As String, p As String, agreed As String)
        Dim xml As String = "<userdata>"
        xml = xml & "<username>" & System.Security.SecurityElement.Escape(u) & "</username>"
        ' Base64 output contains no XML special characters, so unlike the other two values it
        ' needs no escaping.
        xml = xml & "<password>" & Convert.ToBase64String(ProtectedData.Protect(Encoding.UTF8.GetBytes(p), Nothing, DataProtectionScope.CurrentUser)) & "</password>"
        xml = xml & "<agreed>" & System.Security.SecurityElement.Escape(agreed) & "</agreed>"
        xml = xml & "</userdata>"

        Dim ff As String = GetSettingsFileFolder()
        Dim settingsfile As String = ff & "/" & SETTINGS_FILE

        ' File.Delete does nothing when the file is missing, so a first save works as long as the
        ' folder exists.
        File.Delete(settingsfile)
        File.WriteAllText(settingsfile, xml)
    End Sub

    Private Function GetSettingsFileFolder() As String
        ' Windows accepts the forward slash as a separator, so the joined paths resolve under the
        ' roaming application data folder.
        Dim parentFolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        Dim dataFolderPath As String = parentFolderPath & "/StoreLauncher"

        Return dataFolderPath
    End Function

    Public Function GetLauncherVersion() As String
        Return LAUNCHER_VERSION
    End Function

    ''' <summary>
    ''' Empty or Nothing is ignored, so an override once set cannot be cleared through this method.
    ''' </summary>
    Public Sub SetLoginURLForStoreAlternate(lurl As String)
        If Not String.IsNullOrEmpty(lurl) Then
            StoreLoginURL_Alternate = lurl
        End If
    End Sub

    Private Function GetLoginURLForStore()
        If Not String.IsNullOrEmpty(StoreLoginURL_Alternate) Then
            Return StoreLoginURL_Alternate
        End If

        Return URL_ESTORELOGIN
    End Function

    ''' <summary>
    ''' Returns the response with all whitespace removed, an empty string if the body was empty, or
    ''' text starting "Communication error: " on any exception, so callers must tell a token from an
    ''' error by its content.
    ''' </summary>
    Public Function GetLoginTokenFromStore(loginusername As String, loginpassword As String, userserialkey As String) As String
        Dim loginToken As String = ""

        Try
            Using webClient As New WebClient

                Dim formData As New Collections.Specialized.NameValueCollection

                formData.Add("do", "login")
                ' Username and password are sent as Base64 of their UTF-8 bytes, which is an
                ' encoding only.
                formData.Add("u", Convert.ToBase64String(Encoding.UTF8.GetBytes(loginusername)))
                formData.Add("p", Convert.ToBase64String(Encoding.UTF8.GetBytes(loginpassword)))
                formData.Add("s", userserialkey)
                formData.Add("v", GetLauncherVersion())

                ' The Integer length is converted to its decimal text before hashing, so the
                ' header depends only on the length of the default login URL, even when the post
                ' goes to the alternate URL.
                webClient.Headers.Add("LauncherInit", GetSHA1Hash(URL_ESTORELOGIN.Length))

                Dim Response As Byte() = webClient.UploadValues(GetLoginURLForStore(), "POST", formData)
                Dim result As String = New UTF8Encoding().GetString(Response)
                If Not String.IsNullOrEmpty(result) Then
                    loginToken = RemoveWhitespace(result)
                End If

            End Using
        Catch ex As Exception
            loginToken = "Communication error: " & ex.Message
        End Try

        Return loginToken
    End Function

    ''' <summary>
    ''' For example "ab c\r\n12" becomes "abc12"; Nothing input throws.
    ''' </summary>
    Public Shared Function RemoveWhitespace(fullString As String) As String
        ' removes all whitespace characters including newlines.
        Return New String(fullString.Where(Function(x) Not Char.IsWhiteSpace(x)).ToArray)
    End Function

    Public Sub OpenLinkInBrowser(url As String)
        ' Older systems get the plain shell start; newer ones retry through explorer.exe when the
        ' shell start throws.
        If IsLowerThanWindows8() Then
            Process.Start(url)
            Return
        End If

        Try
            Process.Start(New ProcessStartInfo(url))
        Catch ex As Exception
            Process.Start("explorer.exe", url)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True for Windows 9x, NT 3 to 6.1 and CE, and False for 6.2 and above. Version 6.3
    ''' and any unlisted 5.x minor fall through the inner Select to the Return False after it, and
    ''' non-Windows platforms reach the final Return False.
    ''' </summary>
    Public Function IsLowerThanWindows8() As Boolean
        Select Case Environment.OSVersion.Platform
            Case PlatformID.Win32S
                Return True

            Case PlatformID.Win32Windows
                'This is Win95 onwards on 16 or 32 bit platforms level OS
                Select Case Environment.OSVersion.Version.Minor
                    Case 0
                        'Windows95
                        Return True

                    Case 10
                        'Windows98 or WindowsME (?)
                        Return True

                    Case 90
                        'WindowsME
                        Return True

                    Case Else
                        'OOops! future Win9 ?
                        Return True

                End Select

            Case PlatformID.Win32NT
                'This is Windows NT onwards on 86or 64 bit level OS
                Select Case Environment.OSVersion.Version.Major
                    Case 3
                        'WindowsNT3 (beta Windows*)
                        Return True

                    Case 4
                        'WindowsNT4
                        Return True

                    Case 5
                        'This is Win2000 onwards
                        Select Case Environment.OSVersion.Version.Minor
                            Case 0
                                'Win2000
                                Return True

                            Case 1
                                'WinXP
                                Return True

                            Case 2
                                'XP64 or Win2003 or Win2003r2
                                Return True

                        End Select

                    Case 6
                        'This is WindowsVista onwards (vista, Win2008, Win7, 8.0, 8.1)
                        'Not the WinRT which has Major Version
                        Select Case Environment.OSVersion.Version.Minor
                            Case 0
                                'Vista
                                Return True

                            Case 1
                                'Win7, Win2008r2
                                Return True

                            Case 2
                                'Win8, Win2012
                                Return False

                        End Select

                    Case Else
                        Return False

                End Select
                Return False

            Case PlatformID.WinCE
                'This is WinCE OS
                Return True

        End Select
        Return False
    End Function

    ''' <summary>
    ''' The pattern matches any character outside ASCII letters and digits, so an empty string
    ''' returns True and accented letters return False.
    ''' </summary>
    Public Function IsAlphaNumeric(strToCheck As String) As Boolean
        Dim objAlphaPattern As New Regex("[^a-zA-Z0-9]")
        Return Not objAlphaPattern.IsMatch(strToCheck)
    End Function


    ''' <summary>
    ''' ASCII encoding turns each non-ASCII character into '?', so different non-ASCII inputs can
    ''' hash alike; the 20 digest bytes become 40 lowercase hex digits, with byte 10 giving "0a".
    ''' </summary>
    Public Function GetSHA1Hash(strToHash As String) As String
        Dim sha1Obj As New System.Security.Cryptography.SHA1CryptoServiceProvider
        Dim bytesToHash() As Byte = System.Text.Encoding.ASCII.GetBytes(strToHash)

        bytesToHash = sha1Obj.ComputeHash(bytesToHash)

        Dim strResult As String = ""

        For Each b As Byte In bytesToHash
            strResult += b.ToString("x2")
        Next

        Return strResult
    End Function

    ''' <summary>
    ''' POSTdata must already be URL-encoded, because it is sent as ASCII bytes under the form
    ''' content type.
    ''' </summary>
    Public Shared Function WRequest(ByVal URL As String, ByVal method As String, ByVal POSTdata As String) As String
        Dim responseData As String = ""
        Try
            ' These ServicePointManager settings are process-wide, so after the first call they
            ' also govern other HTTPS requests in the process, including the WebClient login post;
            ' only TLS 1.2 is offered.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf WReq_AcceptValidCertificates
            System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

            Dim hwrequest As Net.HttpWebRequest = CType(Net.HttpWebRequest.Create(URL), HttpWebRequest)
            hwrequest.Accept = "*/*"
            hwrequest.AllowAutoRedirect = True
            hwrequest.MaximumAutomaticRedirections = 4
            hwrequest.UserAgent = "taldelor/launcherv7"
            hwrequest.Timeout = 60000
            hwrequest.Method = method

            If hwrequest.Method = "POST" Then
                hwrequest.ContentType = "application/x-www-form-urlencoded" 'set content type

                'encode the post values and assign it to myPostDataBytes varaiable in bytes format since this will go into body of the request as stream
                Dim myPostDataBytes As Byte() = New Text.ASCIIEncoding().GetBytes(POSTdata)
                hwrequest.ContentLength = myPostDataBytes.Length() 'set the total length of post values

                'get the Request writer to dump data to the URL as stream
                Dim dataStream As IO.Stream = hwrequest.GetRequestStream()
                dataStream.Write(myPostDataBytes, 0, myPostDataBytes.Length) 'which actually writes myPostDataBytes bytes to the dataStream
                dataStream.Close()
            End If

            Using hwresponse As Net.HttpWebResponse = CType(hwrequest.GetResponse(), Net.HttpWebResponse)
                ' GetResponse throws for error statuses, which land in the catch, so this check
                ' matters for other 2xx replies such as 204, which return an empty string.
                If hwresponse.StatusCode = Net.HttpStatusCode.OK Then
                    Dim responseStream As IO.StreamReader = New IO.StreamReader(hwresponse.GetResponseStream())
                    responseData = responseStream.ReadToEnd()
                End If
            End Using
        Catch e As Exception
            ' Errors come back as text starting "Error: " rather than as an exception, so callers
            ' must check that prefix.
            responseData = "Error: " & e.Message
        End Try

        Return responseData
    End Function

    ''' <summary>
    ''' A server certificate is accepted only when the framework reported no name, chain or
    ''' availability errors.
    ''' </summary>
    Public Shared Function WReq_AcceptValidCertificates(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
        Return sslPolicyErrors = SslPolicyErrors.None
    End Function
End Class
