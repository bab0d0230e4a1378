Imports System.Collections.Specialized
Imports System.Net
Imports System.Text

''' <summary>
''' Posts name and value pairs as a form.
''' </summary>
Public Class HttpPost
    Private _Url As String
    Private _Pairs As List(Of KeyValuePair(Of String, String))

    ''' <summary>
    ''' Raised with the reply's text; a request that fails raises nothing.
    ''' </summary>
    Public Event ReGet(ByVal s As String)

    Sub New(ByVal url As String, ByVal pairs As List(Of KeyValuePair(Of String, String)))
        _Url = url
        _Pairs = pairs
    End Sub

    Sub Send()
        Dim re As String
        Try
            Dim nv As New NameValueCollection
            For Each p In _Pairs
                nv.Add(p.Key, p.Value)
            Next
            Using wc As New WebClient
                re = Encoding.UTF8.GetString(wc.UploadValues(_Url, "POST", nv))
            End Using
        Catch ex As Exception
            Return
        End Try
        RaiseEvent ReGet(re)
    End Sub
End Class
