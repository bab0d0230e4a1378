' Turns Obj into JSON text with Newtonsoft.Json and stores it at Path, either written directly or
' handed to MyDes, and reads it back by the matching route. Path, and optionally Key, must be set
' before any save or read call; Key is given to MyDes only when it is non-empty. ReadJson and
' ReadJsonDes deliver the parsed object through the ReObj event instead of returning it, while
' ReadJsonD returns the raw text. Every read method catches its exceptions and shows them in a
' message box.
Imports Newtonsoft.Json

Public Class MyJson
    Private _Obj As Object
    Private _Path, _Key As String

    ''' <summary>
    ''' An empty key makes the Key &lt;&gt; "" checks below leave MyDes's TheKay unset.
    ''' </summary>
    Sub New()
        _Key = ""
    End Sub

    Public Property Obj() As Object
        Get
            Return _Obj
        End Get
        Set(ByVal value As Object)
            _Obj = value
        End Set
    End Property

    Public Property Path() As String
        Get
            Return _Path
        End Get
        Set(ByVal value As String)
            _Path = value
        End Set
    End Property

    Public Property Key() As String
        Get
            Return _Key
        End Get
        Set(ByVal value As String)
            _Key = value
        End Set
    End Property

    ''' <summary>
    ''' Returns "Success", or "Fail" when the file could not be written.
    ''' </summary>
    Function SaveJson() As String
        Dim json = JsonConvert.SerializeObject(Obj)
        ' Mode 2 maps to FileMode.Create, so an existing file is overwritten rather than appended
        ' to.
        Return writeNewtext(_Path, 2, json)
    End Function

    Sub SaveJsonDes()
        Dim json = JsonConvert.SerializeObject(Obj)
        Dim des As New MyDes(json, _Path)
        If Key <> "" Then des.TheKay = Key
        des.WriteStr()
    End Sub

    Public Event ReObj(ByVal obj As Object)

    Sub ReadJson()
        Try
            Dim json = GetTxt()
            ' DeserializeObject(Of Object) yields a Newtonsoft token such as a JObject, not an
            ' instance of the saved type, so ReObj handlers receive JSON tokens.
            Dim obj = JsonConvert.DeserializeObject(Of Object)(json)
            RaiseEvent ReObj(obj)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Sub ReadJsonDes()
        Try
            ' The empty first argument is passed because only ReadStrFn's result is used here.
            Dim des As New MyDes("", _Path)
            If Key <> "" Then des.TheKay = Key
            Dim json = des.ReadStrFn()
            Dim obj = JsonConvert.DeserializeObject(Of Object)(json)
            RaiseEvent ReObj(obj)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Function ReadJsonD() As String
        Dim json = ""
        Try
            Dim des As New MyDes("", _Path)
            If Key <> "" Then des.TheKay = Key
            json = des.ReadStrFn()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return json
    End Function

    Private Function writeNewtext(ByVal path As String, ByVal opi As Integer, ByVal msg As String) As String
        If path = "" Then writeNewtext = "Fail" : Exit Function
        Dim mymd As System.IO.FileMode
        ' opi 1 appends, 3 requires an existing file, and 2 or any other value creates or
        ' truncates the file.
        Select Case opi
            Case 1
                mymd = System.IO.FileMode.Append  'is it add atom at last.
            Case 2
                mymd = System.IO.FileMode.Create
            Case 3
                mymd = System.IO.FileMode.Open
            Case Else
                mymd = System.IO.FileMode.Create
        End Select

        Dim myEx As System.IO.StreamWriter
        Try
            Dim myfs As New System.IO.FileStream(path, mymd)
            myEx = New System.IO.StreamWriter(myfs)
            myEx.WriteLine(msg)
            myEx.Close()
            myfs.Close()
            myfs = Nothing
            writeNewtext = "Success"
        Catch ex As Exception
            writeNewtext = "Fail"
            ex = Nothing
        End Try
        mymd = Nothing
    End Function

    Private Function GetTxt() As String
        Dim str As String = ""
        str = IO.File.ReadAllText(_Path)
        Return str
    End Function
End Class
