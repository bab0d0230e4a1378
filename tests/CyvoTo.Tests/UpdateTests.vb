Imports System.Net
Imports System.Threading

Public Class UpdateTests
    ''' <summary>
    ''' Runs GetNewVersion on a background thread through a proxy of the test's own and returns
    ''' its first ReVersion, with the request the proxy saw.
    ''' </summary>
    Private Function FirstVersion(ByVal version As Integer, ByVal reply As String, ByRef request As String) As Boolean
        ' The default proxy is process-wide, so it is saved here and restored in Finally;
        ' AssemblyInfo turns off parallel tests for this reason.
        Dim old = WebRequest.DefaultWebProxy
        Using srv As New Loopback(reply), got As New ManualResetEvent(False)
            Dim result As Boolean
            ' Pointing the proxy at Loopback makes GetNewVersion's request reach the test's
            ' listener whatever host it names.
            WebRequest.DefaultWebProxy = New WebProxy(srv.Url)
            Try
                Dim u As New update("", "ZiTie.exe", "zitie", version)
                AddHandler u.ReVersion, Sub(b)
                                            result = b
                                            got.Set()
                                        End Sub
                Dim t As New Thread(AddressOf u.GetNewVersion) With {.IsBackground = True}
                t.Start()
                ' The test fails unless ReVersion is raised within 10 seconds.
                Assert.True(got.WaitOne(10000))
            Finally
                WebRequest.DefaultWebProxy = old
            End Try
            request = srv.Request
            Return result
        End Using
    End Function

    <Fact>
    Public Sub GetNewVersion_TellsWhetherTheNumberBeforeTheBarIsNewer()
        Dim request As String = ""
        Assert.True(FirstVersion(17111001, "17120101|新版本", request))
        ' Through a proxy the request line carries the absolute URL, so the path is checked with
        ' Contains, not StartsWith.
        Assert.Contains("/softdown/zitie/update.html", request)
        ' 17120101 is larger than 17111001, so the first call reports True; an equal number before
        ' the bar reports False.
        Assert.False(FirstVersion(17111001, "17111001|", request))
    End Sub
End Class
