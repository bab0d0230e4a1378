''' <summary>
''' Writes a key under a name made unique by a GUID, then checks that IsExistKey finds it with the
''' name in another letter case and that DeleteKey given the lowercase name removes it.
''' </summary>
Public Class AutomaticTests
    <Fact>
    Public Sub WriteKey_IsFoundIgnoringCase_AndDeleteKeyRemovesIt()
        Dim a As New Automatic
        Dim name = "CyvoToTest" & Guid.NewGuid().ToString("N")
        Assert.False(a.IsExistKey(name))
        Assert.True(a.WriteKey(name, "zitie.exe"))
        Assert.True(a.IsExistKey(name.ToUpper()))
        a.DeleteKey(name.ToLower())
        Assert.False(a.IsExistKey(name))
    End Sub
End Class
