'Runs the stand-in web services as the README starts them, for the tests of one class.
Public Class StandIn
    Implements IDisposable

    Public Const Url As String = "http://127.0.0.1:8080"
    Private ReadOnly process As Process

    Public Sub New()
        ' The services start with the same credentials that Account returns. The working directory
        ' is the test output folder, which is where WebServices.exe is looked for.
        process = Process.Start(New ProcessStartInfo("mono", "WebServices.exe " & Url & "/ conduituser conduitpass CUST01 keywordpass") With {
            .UseShellExecute = False, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory})
        ' This polls for about ten seconds, 100 tries 100 ms apart. If the port never opens, the
        ' constructor still returns and the tests fail later.
        For tries = 1 To 100
            Try
                Using client As New Net.Sockets.TcpClient("127.0.0.1", 8080)
                End Using
                Return
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Shared Function Account() As AppConfig
        Return New AppConfig With {
            .AppConfigId = 1, .ConduitUserName = "conduituser", .ConduitPassword = "conduitpass", .CustomerCode = "CUST01",
            .WebServiceUrl = Url, .KeywordWebServiceUrl = Url, .KeywordPassword = "keywordpass", .ServerIP = "127.0.0.1"}
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        process.Kill()
        ' Dispose returns only after the killed process has ended.
        process.WaitForExit()
    End Sub
End Class
