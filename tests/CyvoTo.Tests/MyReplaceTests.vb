''' <summary>
''' Pins down MyReplace's helpers through one instance: ReplaceSave's cleanup of a file's lines,
''' ChgStr's normalizing of comma and bracket lists, character replacement with and without keeping
''' dots, token filtering in ReplaceC, the smaller join and search helpers, and validate.
''' </summary>
Public Class MyReplaceTests
    Private ReadOnly R As New MyReplace

    <Fact>
    Public Sub ReplaceSave_DropsRepeatsShortLinesAndTheGivenLine()
        Dim f = IO.Path.GetTempFileName()
        IO.File.WriteAllText(f, "abc" & vbCrLf & "abc" & vbCrLf & "x" & vbCrLf & "skip" & vbLf & "def" & vbCrLf)
        R._File = f
        R._ReplaceStr = "skip"
        R.ReplaceSave()
        ' From abc, abc, x, skip and def, the repeated abc, the one-letter x and the given skip
        ' line are dropped. The bare LF before def still splits a line, and the rewritten file
        ' begins with a line break.
        Assert.Equal(vbCrLf & "abc" & vbCrLf & "def" & Environment.NewLine, IO.File.ReadAllText(f))
        IO.File.Delete(f)
    End Sub

    <Fact>
    Public Sub ChgStr_JoinsBracketsWithBarsAndCollapsesCommas()
        Assert.Equal("a,b", R.ChgStr("A, ,B"))
        ' Each bracketed group becomes one comma list, groups are joined with bars, empty items
        ' collapse and letters are lowered. Input of only spaces gives "!Input".
        Assert.Equal("a|b,c", R.ChgStr("[A] [B,,C,]"))
        Assert.Equal("!Input", R.ChgStr("   "))
    End Sub

    <Fact>
    Public Sub ReplaceNoStr_KeepsDotsWhileReplaceNoDStrDoesNot()
        Assert.Equal("ab_c.d", R.ReplaceNoStr("Ab c.d", "_"))
        Assert.Equal("ab_c_d", R.ReplaceNoDStr("Ab c.d", "_"))
    End Sub

    <Fact>
    Public Sub ReplaceC_KeepsDistinctLongTokensNotEndingInDotOrDash()
        ' Of the tokens, x is dropped as too short, the second abcd as a repeat, and -efg and
        ' hijk. are dropped too; only abcd and wxyz remain, joined with ";".
        Assert.Equal("abcd;wxyz", R.ReplaceC("abcd, x ,abcd,-efg,hijk.,wxyz", ",", ";"))
    End Sub

    <Fact>
    Public Sub ReplaceL_TrimLR_AddStr_MyInstr()
        Assert.Equal("a,b", R.ReplaceL("a,,,b", ","))
        Assert.Equal("a", R.TrimLR(" ,a, ,", ","))
        Assert.Equal("x", R.AddStr("", "x", "|"))
        Assert.Equal("x|y", R.AddStr("x", "y", "|"))
        ' MyInstr matches whole bar-separated items only, so "c" is not found inside "cd".
        Assert.True(R.MyInstr("ab|cd", "cd", "|"))
        Assert.False(R.MyInstr("ab|cd", "c", "|"))
    End Sub

    <Fact>
    Public Sub Vilidate_NeedsOneWordCharacterBarDotOrUnderscore()
        Assert.True(R.validate("#.#"))
        Assert.False(R.validate("#-#"))
    End Sub
End Class
