' Holds program-wide settings and the page-layout builder. GetPage turns five integer codes (P, F,
' t, g, x) into a RalnoLio.PaperS. It picks one of the shared S_Tools and P_Dige instances from
' Common_V, takes the cell size from the tool, and then looks up page size and cell counts in
' fixed nested tables. Several fields are filled while the module's shared fields initialise: Cid
' comes from CyvoTo.id, and two strings come from MyDes.decrypt.
Imports CyvoTo
Imports RalnoLio
Imports System.IO
Imports System.Drawing
Partial Module Common
    ''' <summary>
    ''' Declared without an As clause, so the field's type is Object, holding a String.
    ''' </summary>
    Public SoftMain = "易字帖.exe"
    Public FontLib As New List(Of Ziti)
    Public FontLibTmp As New List(Of Ziti)
    Public Upexe = "update.exe"
    Public MyVer As Integer = 17111001
    ''' <summary>
    ''' Evaluated once, during module initialisation, through CyvoTo.id; an exception there would
    ''' surface as a TypeInitializationException on first use of Common.
    ''' </summary>
    Public Cid As String = New CyvoTo.id().GetId
    Public MyChat As New Chat

    ''' <summary>
    ''' The codes match the Id values of the shared instances: t selects YinB, Runb or Maob (Id
    ''' 0–2); g selects Tian, MiGE, Fang or Xian (Id 0–3); F matches PaperS (0) or PaperH (1). P = 0
    ''' is a single ISOA4 page, and P = 1 is that page with its width doubled. Negative t and g are
    ''' clamped to 0. Values above the tables, or P, F or x outside 0–1 where tested, leave the
    ''' matching members of Ps unassigned.
    ''' </summary>
    Public Function GetPage(ByVal P As Integer, F As Integer, t As Integer, g As Integer, x As Integer) As RalnoLio.PaperS
        Dim Ps As New RalnoLio.PaperS
        Dim Tool As S_Tools

        ' YinB is preset so that a t above 2, which no case matches, still yields a tool; the
        ' nested tables below then assign no Num for that t.
        Tool = YinB
        ' Only negatives are clamped: t = -3 becomes 0 and is then treated as YinB, both in the
        ' tool choice and in the Num tables.
        Select Case t
            Case < 0
                t = 0
        End Select
        Select Case t
            Case 0
                Tool = YinB
            Case 1
                Tool = Runb
            Case 2
                Tool = Maob
        End Select
        Ps.Tool = Tool
        ' FX is True for any x other than 0, but the line-grid branches below only handle x = 0
        ' and x = 1; other x values leave Dige as Xian and Num unassigned.
        Select Case x
            Case 0
                Ps.FX = False
            Case Else
                Ps.FX = True
        End Select
        ' Same clamp as for t: g = -1 becomes 0 (Tian), while g above 3 matches nothing here,
        ' leaving Dige and SWH unassigned.
        Select Case g
            Case < 0
                g = 0
        End Select
        ' Every grid starts with a square cell whose side is the tool's width, for example Runb
        ' (90, 70) gives 90 × 90. Xian keeps this only if x matches neither line-grid branch
        ' below.
        Select Case g
            Case 0
                Ps.Dige = Tian
                Ps.SWH = New SizeF(Tool.SWH.Width, Tool.SWH.Width)
            Case 1
                Ps.Dige = MiGE
                Ps.SWH = New SizeF(Tool.SWH.Width, Tool.SWH.Width)
            Case 2
                Ps.Dige = Fang
                Ps.SWH = New SizeF(Tool.SWH.Width, Tool.SWH.Width)
            Case 3
                Ps.Dige = Xian
                Ps.SWH = New SizeF(Tool.SWH.Width, Tool.SWH.Width)
        End Select
        ' Page size and cell counts depend on P, F, t and g together, so each leaf writes Num
        ' directly. In every entry the count times the cell side stays within the page, as the
        ' traces below show.
        Select Case P
            Case 0
                Select Case F
                    Case 0
                        ' ISOA4 is about 793.7 × 1122.5 units, so F = 0 gives a taller-than-wide
                        ' page; F = 1 swaps the two sides.
                        Ps.WH = New SizeF(ISOA4.Width, ISOA4.Height)
                        Select Case t
                            Case 0 '硬笔
                                Select Case g
                                    Case 0, 1, 2
                                        ' With YinB's 60-unit square cell: 12 × 60 = 720 ≤ 793.7
                                        ' across and 16 × 60 = 960 ≤ 1122.5 down.
                                        Ps.Num = New XYN(12, 16)
                                    Case 3
                                        Select Case x
                                            Case 0 '横向
                                                ' HXian cells are the tool's Height × Width, 55 × 60
                                                ' for YinB, so 13 × 55 = 715 fit across instead of
                                                ' 12. SXian below keeps 60 × 55 and gains rows
                                                ' instead: 18 × 55 = 990.
                                                Ps.Num = New XYN(13, 16)
                                                Ps.Dige = HXian
                                                Ps.SWH = New SizeF(Tool.SWH.Height, Tool.SWH.Width)
                                            Case 1 '纵向
                                                Ps.Num = New XYN(12, 18)
                                                Ps.Dige = SXian
                                                Ps.SWH = New SizeF(Tool.SWH.Width, Tool.SWH.Height)
                                        End Select


                                End Select
                            Case 1 '软笔
                                Select Case g
                                    Case 0, 1, 2
                                        ' Runb's 90-unit square cell: 7 × 90 = 630 across and 11 ×
                                        ' 90 = 990 down. The line-grid branches use the 70-unit
                                        ' side to fit 9 columns (630) or 14 rows (980).
                                        Ps.Num = New XYN(7, 11)
                                    Case 3
                                        Select Case x
                                            Case 0 '横向
                                                Ps.Num = New XYN(9, 11)
                                                Ps.Dige = HXian
                                                Ps.SWH = New SizeF(Tool.SWH.Height, Tool.SWH.Width)
                                            Case 1 '纵向
                                                Ps.Num = New XYN(7, 14)
                                                Ps.Dige = SXian
                                                Ps.SWH = New SizeF(Tool.SWH.Width, Tool.SWH.Height)
                                        End Select


                                End Select
                            Case 2 '毛笔
                                Select Case g
                                    Case 0, 1, 2
                                        ' Maob's SWH is 240 × 240, so swapping its sides for HXian
                                        ' or SXian changes nothing, and every Maob branch here
                                        ' keeps 3 × 4 (720 × 960).
                                        Ps.Num = New XYN(3, 4)
                                    Case 3
                                        Select Case x
                                            Case 0 '横向
                                                Ps.Num = New XYN(3, 4)
                                                Ps.Dige = HXian
                                                Ps.SWH = New SizeF(Tool.SWH.Height, Tool.SWH.Width)
                                            Case 1 '纵向
                                                Ps.Num = New XYN(3, 4)
                                                Ps.Dige = SXian
                                                Ps.SWH = New SizeF(Tool.SWH.Width, Tool.SWH.Height)
                                        End Select


                                End Select
                        End Select
                    Case 1
                        ' Wider-than-tall A4, about 1122.5 × 793.7. The square-cell counts are the
                        ' portrait ones swapped (12 × 16 becomes 16 × 12), while the line-grid
                        ' counts are refitted to the new sides, for example 18 × 55 = 990 and 16 ×
                        ' 60 = 960.
                        Ps.WH = New SizeF(ISOA4.Height, ISOA4.Width)
                        Select Case t
                            Case 0 '硬笔
                                Select Case g
                                    Case 0, 1, 2
                                        Ps.Num = New XYN(16, 12)
                                    Case 3
                                        Select Case x
                                            Case 0 '横向
                                                Ps.Num = New XYN(18, 12)
                                                Ps.Dige = HXian
                                                Ps.SWH = New SizeF(Tool.SWH.Height, Tool.SWH.Width)
                                            Case 1 '纵向
                                                Ps.Num = New XYN(16, 13)
                                                Ps.Dige = SXian
                                                Ps.SWH = New SizeF(Tool.SWH.Width, Tool.SWH.Height)
                                        End Select


                                End Select
                            Case 1 '软笔
                                Select Case g
                                    Case 0, 1, 2
                                        Ps.Num = New XYN(11, 7)
                                    Case 3
                                        Select Case x
                                            Case 0 '横向
                                                Ps.Num = New XYN(14, 7)
                                                Ps.Dige = HXian
                                                Ps.SWH = New SizeF(Tool.SWH.Height, Tool.SWH.Width)
                                            Case 1 '纵向
                                                Ps.Num = New XYN(11, 9)
                                                Ps.Dige = SXian
                                                Ps.SWH = New SizeF(Tool.SWH.Width, Tool.SWH.Height)
                                        End Select


                                End Select
                            Case 2 '毛笔
                                Select Case g
                                    Case 0, 1, 2
                                        Ps.Num = New XYN(4, 3)
                                    Case 3
                                        Select Case x
                                            Case 0 '横向
                                                Ps.Num = New XYN(4, 3)
                                                Ps.Dige = HXian
                                                Ps.SWH = New SizeF(Tool.SWH.Height, Tool.SWH.Width)
                                            Case 1 '纵向
                                                Ps.Num = New XYN(4, 3)
                                                Ps.Dige = SXian
                                                Ps.SWH = New SizeF(Tool.SWH.Width, Tool.SWH.Height)
                                        End Select


                                End Select
                        End Select
                End Select
            ' For P = 1, F = 1 comes first and is the wide layout, so F keeps the same meaning as
            ' for P = 0: 0 is taller than wide, 1 is wider than tall.
            Case 1
                Select Case F
                    Case 1
                        ' About 1587.4 × 1122.5: YinB fits 24 × 60 = 1440 across and 17 × 60 =
                        ' 1020 down.
                        Ps.WH = New SizeF(ISOA4.Width * 2, ISOA4.Height)
                        Select Case t
                            Case 0 '硬笔
                                Select Case g
                                    Case 0, 1, 2
                                        Ps.Num = New XYN(24, 17)
                                    Case 3
                                        Select Case x
                                            Case 0 '横向
                                                Ps.Num = New XYN(26, 17)
                                                Ps.Dige = HXian
                                                Ps.SWH = New SizeF(Tool.SWH.Height, Tool.SWH.Width)
                                            Case 1 '纵向
                                                Ps.Num = New XYN(24, 19)
                                                Ps.Dige = SXian
                                                Ps.SWH = New SizeF(Tool.SWH.Width, Tool.SWH.Height)
                                        End Select


                                End Select
                            Case 1 '软笔
                                Select Case g
                                    Case 0, 1, 2
                                        Ps.Num = New XYN(16, 11)
                                    Case 3
                                        Select Case x
                                            Case 0 '横向
                                                Ps.Num = New XYN(19, 11)
                                                Ps.Dige = HXian
                                                Ps.SWH = New SizeF(Tool.SWH.Height, Tool.SWH.Width)
                                            Case 1 '纵向
                                                Ps.Num = New XYN(15, 14)
                                                Ps.Dige = SXian
                                                Ps.SWH = New SizeF(Tool.SWH.Width, Tool.SWH.Height)
                                        End Select


                                End Select
                            Case 2 '毛笔
                                Select Case g
                                    Case 0, 1, 2
                                        Ps.Num = New XYN(6, 4)
                                    Case 3
                                        Select Case x
                                            Case 0 '横向
                                                Ps.Num = New XYN(6, 4)
                                                Ps.Dige = HXian
                                                Ps.SWH = New SizeF(Tool.SWH.Height, Tool.SWH.Width)
                                            Case 1 '纵向
                                                Ps.Num = New XYN(6, 4)
                                                Ps.Dige = SXian
                                                Ps.SWH = New SizeF(Tool.SWH.Width, Tool.SWH.Height)
                                        End Select


                                End Select
                        End Select
                    Case 0
                        ' About 1122.5 × 1587.4, the upright form of the doubled sheet: YinB's 17
                        ' × 24 cells take 1020 × 1440.
                        Ps.WH = New SizeF(ISOA4.Height, ISOA4.Width * 2)
                        Select Case t
                            Case 0 '硬笔
                                Select Case g
                                    Case 0, 1, 2
                                        Ps.Num = New XYN(17, 24)
                                    Case 3
                                        Select Case x
                                            Case 0 '横向
                                                Ps.Num = New XYN(19, 24)
                                                Ps.Dige = HXian
                                                Ps.SWH = New SizeF(Tool.SWH.Height, Tool.SWH.Width)
                                            Case 1 '纵向
                                                Ps.Num = New XYN(17, 26)
                                                Ps.Dige = SXian
                                                Ps.SWH = New SizeF(Tool.SWH.Width, Tool.SWH.Height)
                                        End Select


                                End Select
                            Case 1 '软笔
                                Select Case g
                                    Case 0, 1, 2
                                        Ps.Num = New XYN(11, 16)
                                    Case 3
                                        Select Case x
                                            Case 0 '横向
                                                Ps.Num = New XYN(15, 16)
                                                Ps.Dige = HXian
                                                Ps.SWH = New SizeF(Tool.SWH.Height, Tool.SWH.Width)
                                            Case 1 '纵向
                                                Ps.Num = New XYN(12, 20)
                                                Ps.Dige = SXian
                                                Ps.SWH = New SizeF(Tool.SWH.Width, Tool.SWH.Height)
                                        End Select


                                End Select
                            Case 2 '毛笔
                                Select Case g
                                    Case 0, 1, 2
                                        Ps.Num = New XYN(4, 6)
                                    Case 3
                                        Select Case x
                                            Case 0 '横向
                                                Ps.Num = New XYN(4, 6)
                                                Ps.Dige = HXian
                                                Ps.SWH = New SizeF(Tool.SWH.Height, Tool.SWH.Width)
                                            Case 1 '纵向
                                                Ps.Num = New XYN(4, 6)
                                                Ps.Dige = SXian
                                                Ps.SWH = New SizeF(Tool.SWH.Width, Tool.SWH.Height)
                                        End Select


                                End Select
                        End Select
                End Select
        End Select
        ' Assigning to the function name sets the return value; any member that no case matched
        ' keeps the value it had when Ps was created.
        GetPage = Ps
    End Function
    ''' <summary>
    ''' Declared without New, so it is Nothing until some code assigns a stream.
    ''' </summary>
    Public WinMs As MemoryStream



    Public MyCheck As String = "SoftSup.dll"
    ''' <summary>
    ''' Produced by MyDes.decrypt during module initialisation; only the decrypted result is kept in
    ''' the field.
    ''' </summary>
    Public CheckF As String = New MyDes().decrypt("COOaDsMLHHxCxeA0k4c+G2msvx7zc+LTIr2Zv7Ut6xf7XGjNVaqH0hoLqj6W4Ux+CGYC4pTjyDAW0ER1uDy4+qepo/T2X1zu8a8wPBnsmxtuxhHHAEaT9vHrCQdY8wg2QBD13qQuN74=")
    Public CheckStr As String = ""
    Public FontMdb As String = "Font.Fenmetra"
    ''' <summary>
    ''' A pipe-separated list of three DLL file names followed by the running AppDomain's
    ''' FriendlyName, which for the default domain is the executable's file name.
    ''' </summary>
    Public MyElite As String = "CyvoTo.dll|RalnoLio.dll|FenmetraControls.dll|" & AppDomain.CurrentDomain.FriendlyName
    ''' <summary>
    ''' Also decrypted during module initialisation; a failure in either MyDes call would surface as
    ''' a TypeInitializationException on first use of Common.
    ''' </summary>
    Public Server As String = New MyDes().decrypt("TznBQJvzOk8=")

End Module
