''' <summary>
''' Reads and writes one key of an INI text file: [isection], then iKey=iValue.
''' </summary>
Public Class Profile
    Private _Path As String
    Public Property isection As String = ""
    Public Property iKey As String = ""
    Public Property iValue As String = ""

    ''' <summary>
    ''' Raised by ReadIni with isection &amp; "_" &amp; iKey and the value, "" where it is missing.
    ''' </summary>
    Public Event ReIni(ByVal key As String, ByVal value As String)

    Sub New(ByVal path As String)
        _Path = path
    End Sub

    Private Function Load() As List(Of String)
        If IO.File.Exists(_Path) Then Return IO.File.ReadAllLines(_Path).ToList()
        Return New List(Of String)
    End Function

    ''' <summary>
    ''' Finds the section's header line (head), the line after its last (tail) and the key's line,
    ''' -1 where missing. Names match ignoring case.
    ''' </summary>
    Private Sub Locate(ByVal lines As List(Of String), ByRef head As Integer, ByRef tail As Integer, ByRef line As Integer)
        head = -1 : tail = lines.Count : line = -1
        For i = 0 To lines.Count - 1
            Dim t = lines(i).Trim()
            If t.StartsWith("[") Then
                If head >= 0 Then tail = i : Exit For
                If String.Equals(t, "[" & isection & "]", StringComparison.OrdinalIgnoreCase) Then head = i
            ElseIf head >= 0 AndAlso line < 0 AndAlso t.Contains("=") AndAlso
                String.Equals(t.Split("="c)(0).Trim(), iKey, StringComparison.OrdinalIgnoreCase) Then
                line = i
            End If
        Next
    End Sub

    Sub ReadIni()
        Dim lines = Load(), head, tail, line As Integer
        Locate(lines, head, tail, line)
        Dim v = If(line < 0, "", lines(line).Substring(lines(line).IndexOf("="c) + 1).Trim())
        RaiseEvent ReIni(isection & "_" & iKey, v)
    End Sub

    ''' <summary>
    ''' Replaces the key's line, adds it to its section, or adds both; the file is created.
    ''' </summary>
    Sub WriteIni()
        Dim lines = Load(), head, tail, line As Integer
        Locate(lines, head, tail, line)
        Dim kv = iKey & "=" & iValue
        If line >= 0 Then
            lines(line) = kv
        ElseIf head >= 0 Then
            lines.Insert(tail, kv)
        Else
            lines.Add("[" & isection & "]")
            lines.Add(kv)
        End If
        IO.File.WriteAllLines(_Path, lines)
    End Sub
End Class
