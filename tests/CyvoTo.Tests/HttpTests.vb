''' <summary>
''' Drives HttpPost and GetHtml against a Loopback listener. One test checks the form body sent and
''' the reply handed to ReGet, one checks that ReGet is not raised when nothing answers, and one
''' checks that a page is fetched by GET and decoded with the charset given.
''' </summary>
Public Class HttpTests
    <Fact>
    Public Sub HttpPost_SendsTheFormAndRaisesTheReply()
        Using srv As New Loopback("17111002")
            Dim l As New List(Of KeyValuePair(Of String, String))
            l.Add(New KeyValuePair(Of String, String)("Action", "CheckFile"))
            l.Add(New KeyValuePair(Of String, String)("File", "[a b]"))
            Dim p As New HttpPost(srv.Url, l)
            Dim got As String = Nothing
            AddHandler p.ReGet, Sub(s) got = s
            p.Send()
            Assert.Equal("17111002", got)
            Assert.StartsWith("POST / ", srv.Request)
            Assert.Contains("application/x-www-form-urlencoded", srv.Request)
            ' The brackets and the space in "[a b]" must arrive form-encoded as %5b, + and %5d;
            ' case is ignored because the hex digits may come in either case.
            Assert.EndsWith("Action=CheckFile&File=%5ba+b%5d", srv.Request, StringComparison.OrdinalIgnoreCase)
        End Using
    End Sub

    <Fact>
    Public Sub HttpPost_RaisesNothingWhenTheRequestFails()
        Dim port As Integer
        ' The listener is started and disposed only to get a loopback port that has nothing
        ' listening once it stops, so Send's request fails.
        Using srv As New Loopback("")
            port = New Uri(srv.Url).Port
        End Using
        Dim p As New HttpPost("http://127.0.0.1:" & port & "/", New List(Of KeyValuePair(Of String, String)))
        Dim raised = False
        AddHandler p.ReGet, Sub(s) raised = True
        p.Send()
        Assert.False(raised)
    End Sub

    <Fact>
    Public Sub GetHTML_DecodesThePageWithTheCharset()
        Using srv As New Loopback("17120101|新版本")
            ' The reply holds Chinese text, which Loopback sends as UTF-8, so it survives only if
            ' GetHTML decodes with the charset passed.
            Assert.Equal("17120101|新版本", New GetHtml().GetHTML(srv.Url & "softdown/update.html", "utf-8"))
            Assert.StartsWith("GET /softdown/update.html ", srv.Request)
        End Using
    End Sub
End Class
