''' <summary>
''' Checks Profile's INI writing and reading on temporary files. The helper Read builds a fresh
''' Profile, sets isection and iKey, calls ReadIni and takes the value from the ReIni event. The
''' write test shows that section and key lookups ignore case and that rewriting a key replaces its
''' line in place. The read test shows that a missing file, section or key gives an empty string.
''' </summary>
Public Class ProfileTests
    Private Function Read(ByVal f As String, ByVal section As String, ByVal key As String) As String
        Dim got As String = Nothing
        Dim p As New Profile(f)
        ' ReIni names the pair it reports as section_key, and the handler asserts that before
        ' keeping the value.
        AddHandler p.ReIni, Sub(k, v)
                                Assert.Equal(section & "_" & key, k)
                                got = v
                            End Sub
        p.isection = section
        p.iKey = key
        p.ReadIni()
        Return got
    End Function

    <Fact>
    Public Sub WriteIni_IsReadBack_AndReplacesTheKeyInItsSection()
        Dim f = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ini")
        Dim p As New Profile(f)
        p.isection = "Base" : p.iKey = "ShowMSG" : p.iValue = True
        p.WriteIni()
        p.isection = "Other" : p.iKey = "ShowMSG" : p.iValue = "1"
        p.WriteIni()
        ' The lowercase "base" finds the existing [Base] section, so Size is added there instead
        ' of in a new section.
        p.isection = "base" : p.iKey = "Size" : p.iValue = "12"
        p.WriteIni()
        p.isection = "Base" : p.iKey = "showmsg" : p.iValue = "False"
        p.WriteIni()
        Assert.Equal("False", Read(f, "Base", "ShowMSG"))
        Assert.Equal("12", Read(f, "Base", "Size"))
        Assert.Equal("1", Read(f, "Other", "ShowMSG"))
        ' The rewritten line takes the new key spelling showmsg and keeps its place before Size.
        ' The Boolean True stored first was written as True before being replaced.
        Assert.Equal({"[Base]", "showmsg=False", "Size=12", "[Other]", "ShowMSG=1"}, IO.File.ReadAllLines(f))
        IO.File.Delete(f)
    End Sub

    <Fact>
    Public Sub ReadIni_GivesEmptyForAMissingFileSectionOrKey()
        Dim f = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ini")
        Dim p As New Profile(f)
        Assert.Equal("", Read(f, "Base", "ShowMSG"))
        IO.File.WriteAllLines(f, {"[Base]", "Size=12", "[Other]", "ShowMSG=True"})
        ' ShowMSG exists only under Other, so reading it from Base gives empty, not the other
        ' section's value.
        Assert.Equal("", Read(f, "Base", "ShowMSG"))
        Assert.Equal("", Read(f, "None", "Size"))
        IO.File.Delete(f)
    End Sub
End Class
