' Checks a remote update page every five seconds and reports through ReVersion whether the number
' in its first "|"-separated field exceeds the version given to the constructor.
Imports System.Net
Imports Newtonsoft.Json.Linq

Public Class update
    Private WithEvents myWebclient As New WebClient
    Dim RunNums As Integer = 0
    Dim RunTimes As Boolean = False
    Dim FileNums As Integer = 0
    Dim MainFileName As String
    Dim SoftBuy As Boolean = False
    Dim NowBtnId As Integer = 0
    Dim SoftName As String = ""
    Dim Website As String = ""
    Dim SoftMain As String = ""
    Dim version As Integer = 0
    Dim SBarr As Array
    Sub New(wb As String, sm As String, sn As String, vr As Integer)
        myWebclient.CachePolicy = New System.Net.Cache.RequestCachePolicy(System.Net.Cache.RequestCacheLevel.NoCacheNoStore)
        Website = wb
        SoftMain = sm
        SoftName = sn
        version = vr
        ' A non-empty name gets a trailing slash so it becomes a folder in the URL.
        If SoftName <> "" Then SoftName &= "/"
    End Sub
    Public Event ReVersion(b As Boolean)
    Public Sub GetNewVersion()
        ' The loop never ends, so the calling thread is held and every event is raised on it.
        While (1)
            Dim Url As String = "http://www.updates.example/softdown/" & SoftName & "update.html"
            Try
                Dim GetHtml As CyvoTo.GetHtml = New CyvoTo.GetHtml
                Dim strCode As String = GetHtml.GetHTML(Url, "utf-8")
                SBarr = Split(strCode, "|")
                ' Page text "5|..." against version 4 raises True; a non-numeric field throws, and
                ' that round raises nothing.
                If CInt(SBarr(0)) > version Then
                    RaiseEvent ReVersion(True)
                Else
                    RaiseEvent ReVersion(False)
                End If

            Catch ex As Exception

            End Try
            Threading.Thread.Sleep(5000)
        End While


    End Sub

End Class
