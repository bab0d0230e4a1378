' Cleans up lists of delimited tokens: it collapses repeated separators and brackets into
' '|'-joined lists, swaps disallowed characters for a given string, filters and de-duplicates
' tokens, and rewrites a file so it keeps only its distinct lines. Only ReplaceSave uses the _File
' and _ReplaceStr properties, which must be set before it runs, and ReplaceC reports each token it
' keeps through ReTemp while building its result.
Imports Microsoft.VisualBasic

Public Class MyReplace
    Private FileName As String = ""
    Private ReplaceStr As String = ""

    Property _File() As String
        Get
            Return FileName
        End Get
        Set(ByVal value As String)
            FileName = value
        End Set
    End Property

    'end Neat String for replace remove space ,combin a , 
    Property _ReplaceStr() As String
        Get
            Return ReplaceStr
        End Get
        Set(ByVal value As String)
            ReplaceStr = value
        End Set
    End Property

    'a4wtz % should delete ",",not like 4wtz%,,,
    Function ChgStr(ByVal InputStr) As String
        ' Blank or whitespace-only input returns the marker "!Input" instead of a list.
        If Trim(InputStr) = "" Then ChgStr = "!Input" : Exit Function
        'add "|"
        Dim re As String
        re = LCase(InputStr)

        ' The input is wrapped in brackets, and every bracket is expanded and then collapsed, so
        ' that back-to-back groups written as "][" or "],[" become a single "|"; e.g. "A,,B" ends
        ' as "a,b" because doubled commas collapse and the outer brackets are dropped.
        re = "[" + re + "]"
        re = Replace(re, "]", "][[[[[")
        re = Replace(re, "[", "]]]]][")
        re = Replace(re, "[]", "")
        Do
            If InStr(re, "]]") = 0 Then Exit Do
            re = Replace(re, "]]", "]")
        Loop
        Do
            If InStr(re, "[[") = 0 Then Exit Do
            re = Replace(re, "[[", "[")
        Loop

        '7)replace(txt,",,",","),fasten to Not have ",,",and this ","
        Do
            If InStr(re, ",,") = 0 Then Exit Do
            re = Replace(re, ",,", ",")
        Loop
        re = Replace(Replace(re, "][", "|"), "],[", "|")
        re = Replace(re, " ", "")
        re = Replace(Replace(re, "[", ""), "]", "")

        Do
            If InStr(re, ",,") = 0 Then Exit Do
            re = Replace(re, ",,", ",")
        Loop


        re = Replace(Replace(re, "|,", "|"), ",|", "|")


        Do
            If InStr(re, "||") = 0 Then Exit Do
            re = Replace(re, "||", "|")
        Loop

        ' At most one separator is stripped from each end here, because the loops above have
        ' already collapsed doubled ones.
        If Left(re, 1) = "|" Then re = Right(re, Len(re) - 1)
        If Right(re, 1) = "|" Then re = Left(re, Len(re) - 1)

        If Left(re, 1) = "," Then re = Right(re, Len(re) - 1)
        If Right(re, 1) = "," Then re = Left(re, Len(re) - 1)

        ChgStr = re
    End Function

    Function validate(ByVal InputStr) As Boolean

        Dim RegxStr As String = ("\w|[\|]|[\.]|[_]")


        Dim RegxEx As New System.Text.RegularExpressions.Regex(RegxStr)

        ' IsMatch is true when any word character, "|" or "." appears anywhere, e.g. "!!a" passes
        ' and "!!" fails.
        If RegxEx.IsMatch(InputStr) Then
            validate = True
        Else
            validate = False
        End If
    End Function


    Function ReplaceNoStr(ByVal str As String, ByVal re As String)
        ' Lowercases first, then replaces every character other than letters, digits, "-" and "."
        ' with re; e.g. ("A b.c", "_") gives "a_b.c".
        Return System.Text.RegularExpressions.Regex.Replace(LCase(str), "[^a-zA-Z0-9\-\.]", re)
    End Function

    Function ReplaceNoDStr(ByVal str As String, ByVal re As String)
        ' Same as ReplaceNoStr except that dots are also replaced, so ("A b.c", "_") gives
        ' "a_b_c".
        Return System.Text.RegularExpressions.Regex.Replace(LCase(str), "[^a-zA-Z0-9\-]", re)
    End Function
    Sub ReplaceSave()
        Dim txd As New Text
        Dim re As String = txd.GetTxt(FileName)
        Try
            Dim ss() As String = Split(re, vbLf)
            Dim l As List(Of String) = New List(Of String)
            For Each s As String In ss
                s = Replace(s, vbCr, "")
                l.Add(s)
            Next
            re = ""
            For Each ss1 As String In l.Distinct
                ' Lines of zero or one character and lines equal to ReplaceStr are dropped; each
                ' kept line gets a CRLF prefix, so the rewritten file starts with an empty line.
                If Len(ss1) > 1 Then
                    If ss1 <> ReplaceStr Then re = re & vbCrLf & ss1
                End If
            Next
            Dim myfs As New System.IO.FileStream(FileName, System.IO.FileMode.Create)
            Dim myEx As New System.IO.StreamWriter(myfs)
            myEx.WriteLine(re)
            myEx.Close()
            myfs.Close()
            myfs = Nothing
        Catch ex As Exception
        End Try
    End Sub

    Function ReplaceC(ByVal str As String, ByVal o As String, ByVal n As String) As String
        Dim re As String = str
        Try
            Dim ss() As String = Split(re, o)
            Dim l As List(Of String) = New List(Of String)
            For Each s As String In ss
                l.Add(Trim(s))
            Next
            re = ""
            ' Tokens are trimmed before Distinct, so " abcd" and "abcd" count once; e.g. ("abcd,
            ' ab, abcd, -xyz1", ",", "|") keeps only "abcd", since "ab" is too short and "-xyz1"
            ' starts with "-".
            For Each t As String In l.Distinct
                If Len(t) > 3 Then
                    If Not (Left(t, 1) = "." Or Left(t, 1) = "-" Or Right(t, 1) = "." Or Right(t, 1) = "-") Then
                        If re = "" Then re = t Else re = re & n & t
                        RaiseEvent ReTemp(t)
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        Return re
    End Function

    Event ReTemp(ByVal s As String)
    Function AddStr(ByVal Re As String, ByVal Str As String, ByVal sp As String)
        If Re = "" Then Re = Str Else Re = Re & sp & Str
        Return Re
    End Function

    Function ReplaceL(ByVal str As String, ByVal s As String)
        Do
            ' Repeats until no doubled s remains, e.g. ("a---b", "-") gives "a-b".
            If InStr(str, s & s) > 0 Then str = Replace(str, s & s, s) Else Exit Do
        Loop
        Return str
    End Function

    Function TrimLR(ByVal str As String, ByVal s As String)
        Try
            str = Trim(str)
            ' Whitespace is trimmed again after each removed s, so (" ,a, ,", ",") gives "a".
            Do
                If Left(str, 1) = s Then
                    str = Trim(Right(str, str.Length - 1))
                Else
                    Exit Do
                End If
            Loop

            Do
                If Right(str, 1) = s Then
                    str = Trim(Left(str, str.Length - 1))
                Else
                    Exit Do
                End If
            Loop
            Return str
        Catch ex As Exception
            Return str
        End Try
    End Function
    Function MyInstr(ByVal s1 As String, ByVal s2 As String, ByVal s As String) As Boolean
        ' Matches whole pieces only: ("ab|cd", "cd", "|") is True, but ("ab|cd", "c", "|") is
        ' False.
        Dim ss() As String = Split(s1, s)
        Dim B As Boolean = False
        For I = 0 To UBound(ss)
            If ss(I) = s2 Then B = True : Exit For
        Next
        Return B
    End Function
End Class
