''' <summary>
''' Stand-in for the store's server, for runs on this machine: an HttpListener on 127.0.0.1:8765 that serves
''' the launcher info file (stubs/launcherinfo.dat) and answers the login web service from stubs/accounts.txt
''' </summary>
Module StoreServer

    ''' <summary>
    ''' Serves requests until the process is stopped
    ''' </summary>
    ''' <param name="args">The folder holding launcherinfo.dat and accounts.txt (default: the current folder)</param>
    Sub Main(args As String())
        Dim folder As String = If(args.Length > 0, args(0), ".")
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:8765/")
        listener.Start()

        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim request As HttpListenerRequest = context.Request
            Dim answer As String
            If request.HttpMethod = "GET" AndAlso request.Url.AbsolutePath = "/launcherinfo.dat" Then
                'The launcher splits the file on CR LF
                answer = String.Join(vbCrLf, File.ReadAllLines(Path.Combine(folder, "launcherinfo.dat")))
            ElseIf request.HttpMethod = "POST" AndAlso request.Url.AbsolutePath = "/hp/login/LoginExternal.jsp" Then
                answer = Login(New StreamReader(request.InputStream).ReadToEnd(), Path.Combine(folder, "accounts.txt"))
            Else
                context.Response.StatusCode = 404
                answer = "Not found"
            End If
            Console.WriteLine("server: {0} {1} -> {2} {3}", request.HttpMethod, request.Url.AbsolutePath, context.Response.StatusCode, answer.Split(ChrW(13))(0))

            Dim bytes As Byte() = Encoding.UTF8.GetBytes(answer)
            context.Response.ContentLength64 = bytes.Length
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Loop
    End Sub

    ''' <summary>
    ''' Checks the posted login form (u and p in Base64, s the serial key) against the accounts file
    ''' </summary>
    ''' <returns>A login token starting with LOGIN_ for a known account, else an error text</returns>
    Function Login(body As String, accountsFile As String) As String
        Dim form = Web.HttpUtility.ParseQueryString(body)
        Dim account As String
        Try
            account = Encoding.UTF8.GetString(Convert.FromBase64String(form("u"))) & ":" &
                      Encoding.UTF8.GetString(Convert.FromBase64String(form("p")))
        Catch ex As Exception
            Return "ERROR: malformed login request"
        End Try

        For Each line As String In File.ReadAllLines(accountsFile)
            If line.Trim() = account Then
                Dim hash As Byte() = Security.Cryptography.SHA1.Create().ComputeHash(
                    Encoding.UTF8.GetBytes(account & form("s") & DateTime.UtcNow.Ticks.ToString()))
                Return "LOGIN_" & BitConverter.ToString(hash).Replace("-", "")
            End If
        Next
        Return "ERROR: unknown username or password"
    End Function
End Module
