Imports System.IO

''' <summary>
''' Reports the MD5 of the program's files: Check, File, and the names in Elite (joined by "|")
''' beside File.
''' </summary>
Public Class CheckClass
    Public Property Check As String = ""
    Public Property Elite As String = ""
    Public Property File As String = ""

    ''' <summary>
    ''' Raised with "name:md5" for each file, or "name:" and why there is none, then "CheckOver".
    ''' </summary>
    Public Event ReCheck(ByVal re As String)

    Sub run()
        Dim files As New List(Of String) From {Check, File}
        files.AddRange(Elite.Split({"|"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(n) Path.Combine(Path.GetDirectoryName(File), n)))
        For Each f In files
            Dim re As String
            If Not IO.File.Exists(f) Then
                re = "文件不存在"
            Else
                Try
                    re = GetFileMd5Code(f)
                Catch ex As Exception
                    re = ex.Message
                End Try
            End If
            RaiseEvent ReCheck(Path.GetFileName(f) & ":" & re)
        Next
        RaiseEvent ReCheck("CheckOver")
    End Sub
End Class
