''' <summary>
''' The store's server for the tests, on 127.0.0.1:8766: answers a GET with the launcher info text and a POST
''' with the login answer, keeping the path and body of the last POST
''' </summary>
Public Class FakeStore
    Implements IDisposable

    Private ReadOnly listener As New HttpListener()
    Public LauncherInfo As String = ""
    Public LoginAnswer As String = ""
    Public LoginPath As String = ""
    Public LoginBody As String = ""

    Public Sub New()
        listener.Prefixes.Add("http://127.0.0.1:8766/")
        listener.Start()
        listener.BeginGetContext(AddressOf Answer, Nothing)
    End Sub

    Private Sub Answer(result As IAsyncResult)
        Dim context As HttpListenerContext
        Try
            context = listener.EndGetContext(result)
        Catch ex As Exception
            Return
        End Try
        listener.BeginGetContext(AddressOf Answer, Nothing)

        Dim text As String = LauncherInfo
        If context.Request.HttpMethod = "POST" Then
            LoginPath = context.Request.Url.AbsolutePath
            LoginBody = New IO.StreamReader(context.Request.InputStream).ReadToEnd()
            text = LoginAnswer
        End If
        Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(text)
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class
