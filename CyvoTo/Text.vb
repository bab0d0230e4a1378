''' <summary>
''' Reads a text file.
''' </summary>
Public Class Text
    ''' <summary>
    ''' Returns "" where the file cannot be read, an empty path included.
    ''' </summary>
    Function GetTxt(ByVal path As String) As String
        Try
            Return IO.File.ReadAllText(path)
        Catch ex As Exception
            Return ""
        End Try
    End Function
End Class
