Imports RalnoLio
Partial Module Common
    ''' <summary>
    ''' FontLib is cleared first, so calling this again rebuilds the list instead of adding
    ''' duplicates. FontDir is joined to the file name directly, so it must end with a path
    ''' separator.
    ''' </summary>
    Sub GetFonts()
        FontLib.Clear()
        ' The first numbers run 0 to 11 in list order, and the next two pairs step through a 3 by
        ' 4 grid from (0, 0) to (2, 3).
        FontLib.Add(New Ziti(0, "硬楷", 0, 0, FontDir & "硬楷.TTF", 50, New System.Drawing.Point(0, 0)))
        FontLib.Add(New Ziti(1, "硬行楷", 0, 1, FontDir & "硬行楷.TTF", 50, New System.Drawing.Point(0, 0)))
        FontLib.Add(New Ziti(2, "硬行", 0, 2, FontDir & "硬行.TTF", 35, New System.Drawing.Point(-10, 0)))
        ' 硬隶, 软隶 and 毛隶 all load the same file, 隶书.TTF, and differ only in the later arguments.
        FontLib.Add(New Ziti(3, "硬隶", 0, 3, FontDir & "隶书.TTF", 50, New System.Drawing.Point(0, 0)))
        FontLib.Add(New Ziti(4, "软楷", 1, 0, FontDir & "软楷.TTF", 70, New System.Drawing.Point(0, 0)))
        FontLib.Add(New Ziti(5, "软行楷", 1, 1, FontDir & "软行楷.TTF", 70, New System.Drawing.Point(0, 0)))
        FontLib.Add(New Ziti(6, "软行", 1, 2, FontDir & "软行.TTF", 70, New System.Drawing.Point(0, 0)))
        FontLib.Add(New Ziti(7, "软隶", 1, 3, FontDir & "隶书.TTF", 70, New System.Drawing.Point(0, 0)))
        FontLib.Add(New Ziti(8, "毛楷", 2, 0, FontDir & "毛楷.TTF", 200, New System.Drawing.Point(-10, 0)))
        FontLib.Add(New Ziti(9, "毛行楷", 2, 1, FontDir & "毛行楷.TTF", 200, New System.Drawing.Point(0, 0)))
        FontLib.Add(New Ziti(10, "毛行", 2, 2, FontDir & "毛行.TTF", 170, New System.Drawing.Point(0, 30)))
        FontLib.Add(New Ziti(11, "毛隶", 2, 3, FontDir & "隶书.TTF", 200, New System.Drawing.Point(0, 0)))

    End Sub
End Module
