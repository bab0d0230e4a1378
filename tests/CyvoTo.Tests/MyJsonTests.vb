Imports Newtonsoft.Json.Linq

Public Class MyJsonTests
    Private Class Font
        Public Property Name As String
        Public Property Size As Integer
    End Class

    ''' <summary>
    ''' xUnit builds a new class instance for each test, so each test gets its own Item.
    ''' </summary>
    Private ReadOnly Item As New Font With {.Name = "硬楷", .Size = 50}

    <Fact>
    Public Sub SaveJson_WritesTheObjectAsJson()
        ' GetTempFileName creates an empty file, so the save overwrites an existing file.
        Dim f = IO.Path.GetTempFileName()
        Dim j As New MyJson With {.Obj = Item, .Path = f}
        j.SaveJson()
        ' The saved text is compact JSON, with no indentation or spaces.
        Assert.Equal("{""Name"":""硬楷"",""Size"":50}", IO.File.ReadAllText(f).Trim())
        IO.File.Delete(f)
    End Sub

    <Fact>
    Public Sub SaveJson_IsReadBackUnchanged_AndReportsAFailedWrite()
        Dim f = IO.Path.GetTempFileName()
        ' The percent sequences check that the name is read back exactly as written, with no
        ' unescaping. A good save returns "Success".
        Assert.Equal("Success", New MyJson With {.Obj = New Font With {.Name = "硬楷 50%41%u4E00"}, .Path = f}.SaveJson())
        Dim got As JObject = Nothing
        Dim r As New MyJson With {.Path = f}
        AddHandler r.ReObj, Sub(o) got = o
        r.ReadJson()
        Assert.Equal("硬楷 50%41%u4E00", got("Name").ToString())
        ' A path under a file cannot be created, so the save returns "Fail" instead of throwing.
        Assert.Equal("Fail", New MyJson With {.Obj = Item, .Path = IO.Path.Combine(f, "Fonts.json")}.SaveJson())
        IO.File.Delete(f)
    End Sub

    <Fact>
    Public Sub SaveJsonDes_IsReadBackWithTheSameKey()
        Dim f = IO.Path.GetTempFileName()
        Dim j As New MyJson With {.Obj = Item, .Path = f, .Key = "0f3a"}
        j.SaveJsonDes()
        ' Text written by SaveJsonDes must not hold the name in plain form. With the same Key,
        ' ReadJsonD gives back the JSON text, while ReadJsonDes raises ReObj with the parsed
        ' object.
        Assert.DoesNotContain("硬楷", IO.File.ReadAllText(f))
        Assert.Equal("{""Name"":""硬楷"",""Size"":50}", New MyJson With {.Path = f, .Key = "0f3a"}.ReadJsonD())

        Dim got As JObject = Nothing
        Dim r As New MyJson With {.Path = f, .Key = "0f3a"}
        AddHandler r.ReObj, Sub(o) got = o
        r.ReadJsonDes()
        Assert.Equal("硬楷", got("Name").ToString())
        Assert.Equal(50, CInt(got("Size")))
        IO.File.Delete(f)
    End Sub

    <Fact>
    Public Sub MyDes_RefusesAWrongKeyAndAMissingFile()
        Dim f = IO.Path.GetTempFileName()
        Dim w As New MyDes("{""Name"":""硬楷""}", f) With {.TheKay = "right"}
        w.WriteStr()
        ' Reading with a different TheKay than the one written must throw.
        Assert.ThrowsAny(Of Exception)(Function() New MyDes("", f) With {.TheKay = "wrong"}.ReadStrFn())
        IO.File.Delete(f)
        ' Reading with the right key also throws once the file is gone.
        Assert.ThrowsAny(Of Exception)(Function() New MyDes("", f) With {.TheKay = "right"}.ReadStrFn())
    End Sub
End Class
