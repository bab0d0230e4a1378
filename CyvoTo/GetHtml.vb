Imports System.Net
Imports System.Text

''' <summary>
''' Downloads a page.
''' </summary>
Public Class GetHtml
    ''' <summary>
    ''' Decodes the page with the named charset, such as "utf-8"; failures are thrown.
    ''' </summary>
    Function GetHTML(ByVal url As String, ByVal charset As String) As String
        Using wc As New WebClient
            Return Encoding.GetEncoding(charset).GetString(wc.DownloadData(url))
        End Using
    End Function
End Class
