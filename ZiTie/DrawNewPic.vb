' Builds printable copybook pages. Draw picks a page size and has DrBg paint a white page with a
' ruled cell grid, a border and a footer line. It then has DrawTxt render the whole text into one
' long strip of cells, crops that strip into page-sized windows pasted over the background, and
' raises ReTurnImg once per page. DrBg also sets the shared grid state (NowGongju, xNum, yNum,
' xLen, yLen, x, y) that Draw and DrawTxt read afterwards, so DrBg must run before DrawTxt. The
' integer properties are plain selectors read by Select Case blocks, and values outside the listed
' cases fall to a default or leave that step undone.
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Drawing.Drawing2D.GraphicsPath
Imports ZiTie.Common

Public Class DrawNewPic

    ''' <summary>
    ''' Raised once per page with the zero-based page index, the page count and the page bitmap. The
    ''' same Bitmap object is redrawn for the next page and disposed when Draw finishes, so a
    ''' handler that keeps the image must copy it.
    ''' </summary>
    Public Event ReTurnImg(ByVal id As Integer, ByVal max As Integer, img As Image)
    ''' <summary>
    ''' Receives "Clear" at the start of Draw and "RunOver" after the last page.
    ''' </summary>
    Public Event ReTest(s As String)

    ''' <summary>
    ''' Chosen by SetPage from Psize and Fangxiang on every Draw; its pWidth and pHeight size both
    ''' the background and the page bitmaps.
    ''' </summary>
    Dim NowPage As PageSize
    ''' <summary>
    ''' Replaced by DrBg according to Gongju. Its GSize gives the cell size and its Fsize the base
    ''' glyph size that DrawTxt uses.
    ''' </summary>
    Dim NowGongju As Gongju = RuanBi

    ''' <summary>
    ''' Cell counts across and down, and the grid's pixel extents (each count times GSize.Width).
    ''' All four are written by DrBg and read by Draw and DrawTxt.
    ''' </summary>
    Dim xNum, yNum As Integer, xLen As Integer, yLen As Integer '算出横向格数和纵向格数，长度
    ''' <summary>
    ''' Offsets that centre the grid on the page, set by DrBg.
    ''' </summary>
    Dim x, y As Integer '左上角位置
    ''' <summary>
    ''' mBrush's colour is used for grid lines and the border, while fBrush fills the glyphs and the
    ''' footer line. Both start opaque black and are replaced by the bOp and fOp setters.
    ''' </summary>
    Dim mBrush As New Drawing.SolidBrush(Color.FromArgb(255, 0, 0, 0)),
        fBrush As New Drawing.SolidBrush(Color.FromArgb(255, 0, 0, 0))

    Dim _PSize As Integer = 0,
        _FangXiang As Integer = 0,
        _Gongju As Integer = 0,
        _Shuti As Integer = 0,
        _Dige As Integer = 0,
        _Shuxie As Integer = 0,
        _Xingzhuang As Integer = 0,
        _Yangshi As Integer = 0,
        _Wenzi As String = "", _Ziyou As Boolean = False

    Property Psize() As Integer
        Get
            Return _PSize
        End Get
        Set(value As Integer)
            _PSize = value
        End Set
    End Property

    Property Fangxiang() As Integer
        Get
            Return _FangXiang
        End Get
        Set(value As Integer)
            _FangXiang = value
        End Set
    End Property

    Property Gongju() As Integer
        Get
            Return _Gongju
        End Get
        Set(value As Integer)
            _Gongju = value
        End Set
    End Property

    Property Shuti() As Integer
        Get
            Return _Shuti
        End Get
        Set(value As Integer)
            _Shuti = value
        End Set
    End Property

    Property Dige() As Integer
        Get
            Return _Dige
        End Get
        Set(value As Integer)
            _Dige = value
        End Set
    End Property

    Property Shuxie() As Integer
        Get
            Return _Shuxie
        End Get
        Set(value As Integer)
            _Shuxie = value
        End Set
    End Property

    Property Xingzhuang() As Integer
        Get
            Return _Xingzhuang
        End Get
        Set(value As Integer)
            _Xingzhuang = value
        End Set
    End Property

    Property Yangshi() As Integer
        Get
            Return _Yangshi
        End Get
        Set(value As Integer)
            _Yangshi = value
        End Set
    End Property

    ''' <summary>
    ''' 文字信息
    ''' </summary>
    ''' <remarks>仅需简单的赋值，没有严格的验证</remarks>
    Property Wenzi() As String
        Get
            Return _Wenzi
        End Get
        Set(value As String)
            ' Line breaks are removed so they never occupy a cell, and Len of the result is the
            ' number of cells DrawTxt fills. Assigning Nothing throws, because Replace is called
            ' on the value.
            _Wenzi = value.Replace(vbCr, "").Replace(vbLf, "")
            Trace.Write(vbCrLf & "Len(_Wenzi)=" & Len(_Wenzi))
        End Set
    End Property

    Property Ziyou() As Boolean
        Get
            Return _Ziyou
        End Get
        Set(value As Boolean)
            _Ziyou = value
        End Set
    End Property

    ''' <summary>
    ''' Takes an opacity in percent but reads back the 0–255 alpha. Setting 50 gives 255 * 0.5 =
    ''' 127.5, which VB rounds to even as 128, so the getter then returns 128. A value above 100 or
    ''' below 0 yields an alpha outside 0–255, and FromArgb throws.
    ''' </summary>
    Property bOp As Integer
        Get
            Return mBrush.Color.A
        End Get
        Set(value As Integer)
            mBrush = New SolidBrush(Color.FromArgb(255 * (value / 100), 0, 0, 0))
        End Set
    End Property

    ''' <summary>
    ''' Same percent-to-alpha rule as bOp, applied to fBrush, so it sets the opacity of the text and
    ''' the footer line.
    ''' </summary>
    Property fOp As Integer
        Get
            Return fBrush.Color.A
        End Get
        Set(value As Integer)
            fBrush = New SolidBrush(Color.FromArgb(255 * (value / 100), 0, 0, 0))
        End Set
    End Property

    ''' <summary>
    ''' 选择纸张
    ''' </summary>
    Private Sub SetPage()
        ' Psize 0 selects the A4 pair and Psize 1 the A3 pair. Within each pair, Fangxiang 1 picks
        ' the H variant and any other orientation falls back to the plain one. Any other Psize
        ' gives A4.
        Select Case _PSize
            Case 0
                Select Case _FangXiang
                    Case 0
                        NowPage = A4
                    Case 1
                        NowPage = A4H
                    Case Else
                        NowPage = A4
                End Select
            Case 1
                Select Case _FangXiang
                    Case 0
                        NowPage = A3
                    Case 1
                        NowPage = A3H
                    Case Else
                        NowPage = A3
                End Select
            Case Else
                NowPage = A4
        End Select
    End Sub

    ''' <summary>
    ''' 生成一个拼合图
    ''' </summary>
    Sub Draw()
        Try
            RaiseEvent ReTest("Clear")
            SetPage()

            ' One reusable page bitmap. Each page redraws the full background over it, so nothing
            ' from the previous page survives.
            Dim pnBmp As New Bitmap(NowPage.pWidth, NowPage.pHeight, Drawing.Imaging.PixelFormat.Format32bppArgb)
            Using pnG As Graphics = Graphics.FromImage(pnBmp)
                ' Must run before DrawTxt below, because it sets NowGongju and the grid fields
                ' that supply DrawTxt's arguments and cell sizes.
                Dim bgImg As Image = DrBg()
                pnG.SmoothingMode = SmoothingMode.HighQuality
                Dim txtImg As Image = DrawTxt(xLen, yLen, xNum, yNum, mBrush)
                Dim PageNum As Integer = 0
                ' Shuxie 0 reads pages stacked vertically in the text image and Shuxie 1 reads
                ' them side by side. Any other value produces no pages, only the RunOver signal.
                Select Case _Shuxie
                    Case 0
                        ' Int floors the ratio. For example, a text image 3 * yLen high gives 3
                        ' pages.
                        PageNum = Int(txtImg.Height / yLen)
                        Trace.Write(vbCrLf & "Pn=" & PageNum)
                        For i As Integer = 0 To PageNum - 1
                            pnG.DrawImage(bgImg, New PointF(0, 0))
                            ' Page i copies the grid-sized window starting i * yLen down the text
                            ' image, shifted by Common.TxtPoint, into the grid's position on the
                            ' page.
                            pnG.DrawImage(txtImg, New Rectangle(x, y, xLen, yLen),
                                          New Rectangle(0 + Common.TxtPoint.X, i * yLen + Common.TxtPoint.Y, xLen, yLen), GraphicsUnit.Pixel)
                            RaiseEvent ReTurnImg(i, PageNum, pnBmp)
                            ' Pauses 50 ms on the calling thread after each page event.
                            Threading.Thread.Sleep(50)
                        Next
                    Case 1
                        PageNum = Int(txtImg.Width / xLen)
                        Dim i As Integer = 0
                        ' m starts at the rightmost strip because DrawTxt fills columns from the
                        ' right end of its image. i still numbers the emitted pages from 0 upward.
                        For m As Integer = PageNum - 1 To 0 Step -1
                            pnG.DrawImage(bgImg, New PointF(0, 0))
                            pnG.DrawImage(txtImg, New Rectangle(x, y, xLen, yLen),
                                          New Rectangle(m * xLen, 0, xLen, yLen), GraphicsUnit.Pixel)
                            RaiseEvent ReTurnImg(i, PageNum, pnBmp)
                            i += 1
                            Threading.Thread.Sleep(50)
                        Next
                End Select
                bgImg.Dispose()
                txtImg.Dispose()
                RaiseEvent ReTest("RunOver")
            End Using
            pnBmp.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 生成整个画布背景
    ''' </summary>
    Private Function DrBg() As Image
        ' Painted in place and returned even if drawing stops part-way, because the Catch only
        ' traces the exception.
        Dim ReBmp As New Bitmap(NowPage.pWidth, NowPage.pHeight, Drawing.Imaging.PixelFormat.Format32bppArgb)
        Try
            Using ReG As Graphics = Graphics.FromImage(ReBmp)
                ReG.Clear(Color.White)
                ' These counts use whatever NowGongju holds from the previous call (RuanBi at
                ' first). They stay in effect only when Gongju is outside 0–2, or when Gongju 2
                ' meets a Psize or Fangxiang it does not list. For example, a page 2480 wide with
                ' cells 200 wide gives Int(12.4) - 1 = 11.
                xNum = Int(NowPage.pWidth / NowGongju.GSize.Width) - 1 '算出横向格数
                yNum = Int(NowPage.pHeight / NowGongju.GSize.Height) - 1 '算出纵向格数

                ' Gongju 0 leaves two cells of margin and Gongju 1 leaves one, both derived from
                ' the page size. Gongju 2 uses fixed counts per page size and swaps across and
                ' down for the landscape orientation.
                Select Case _Gongju
                    Case 0 '硬笔
                        NowGongju = YingBi
                        xNum = Int(NowPage.pWidth / NowGongju.GSize.Width) - 2
                        yNum = Int(NowPage.pHeight / NowGongju.GSize.Height) - 2
                    Case 1 '软笔
                        NowGongju = RuanBi
                        xNum = Int(NowPage.pWidth / NowGongju.GSize.Width) - 1
                        yNum = Int(NowPage.pHeight / NowGongju.GSize.Height) - 1
                    Case 2
                        NowGongju = Maobi
                        Select Case _PSize
                            Case 0 'A4
                                Select Case Fangxiang
                                    Case 0 '纵向
                                        xNum = 3
                                        yNum = 4
                                    Case 1 '横向
                                        xNum = 4
                                        yNum = 3
                                End Select
                            Case 1 'A3
                                Select Case Fangxiang
                                    Case 0 '纵向
                                        xNum = 4
                                        yNum = 6
                                    Case 1 '横向
                                        xNum = 6
                                        yNum = 4
                                End Select
                        End Select

                End Select
                xLen = xNum * NowGongju.GSize.Width
                yLen = yNum * NowGongju.GSize.Width

                ' The division is floating-point and the assignment rounds to Integer. For
                ' example, a page 2480 wide with a grid 2200 wide gives x = 140.
                x = (NowPage.pWidth - xLen) / 2
                y = (NowPage.pHeight - yLen) / 2

                Dim dPen As New Drawing.Pen(Drawing.Color.Black) '预定义
                ' Grid lines take mBrush's colour, so bOp controls their opacity.
                dPen.Color = mBrush.Color

                ' Dige 0 and 1 draw a solid cell grid plus dashed centre lines, and Dige 1 adds
                ' diagonals. Dige 2 draws only the solid grid, and Dige 3 draws writing lines that
                ' depend on Shuxie. Any other value draws no inner lines.
                Select Case _Dige
                    Case 0 '田字格
                        ' yNum + 1 horizontal and xNum + 1 vertical solid lines bound every cell,
                        ' including the grid's outer edges.
                        For i As Integer = 0 To yNum
                            ReG.DrawLine(dPen, x, y + i * NowGongju.GSize.Height, xLen + x, y + i * NowGongju.GSize.Height)
                        Next
                        For i As Integer = 0 To xNum
                            ReG.DrawLine(dPen, x + i * NowGongju.GSize.Width, y, x + i * NowGongju.GSize.Width, yLen + y)
                        Next
                        '//虚线
                        dPen.DashStyle = DashStyle.Custom
                        dPen.DashPattern = dashArray
                        ' One dashed line runs through the middle of each row and each column at i
                        ' + 0.5 cells. The CSng conversion keeps half-pixel positions.
                        For i As Integer = 0 To yNum - 1
                            ReG.DrawLine(dPen, x, CSng(y + (i + 0.5) * NowGongju.GSize.Height), xLen + x, CSng(y + (i + 0.5) * NowGongju.GSize.Height))
                        Next
                        For i As Integer = 0 To xNum - 1
                            ReG.DrawLine(dPen, CSng(x + (i + 0.5) * NowGongju.GSize.Width), y, CSng(x + (i + 0.5) * NowGongju.GSize.Width), yLen + y)
                        Next
                    Case 1 '米字格
                        For i As Integer = 0 To yNum
                            ReG.DrawLine(dPen, x, y + i * NowGongju.GSize.Height, xLen + x, y + i * NowGongju.GSize.Height)
                        Next
                        For i As Integer = 0 To xNum
                            ReG.DrawLine(dPen, x + i * NowGongju.GSize.Width, y, x + i * NowGongju.GSize.Width, yLen + y)
                        Next

                        '//虚线
                        dPen.DashStyle = DashStyle.Custom
                        dPen.DashPattern = dashArray
                        For i As Integer = 0 To yNum - 1
                            ReG.DrawLine(dPen, x, CSng(y + (i + 0.5) * NowGongju.GSize.Height), xLen + x, CSng(y + (i + 0.5) * NowGongju.GSize.Height))
                        Next
                        For i As Integer = 0 To xNum - 1
                            ReG.DrawLine(dPen, CSng(x + (i + 0.5) * NowGongju.GSize.Width), y, CSng(x + (i + 0.5) * NowGongju.GSize.Width), yLen + y)
                        Next
                        Trace.Write(vbCrLf & "Xlen=" & xLen & vbCrLf)
                        ' DrawMi returns a strip three times the longer grid side. The window
                        ' copied starts one third in, at exactly xLen or yLen, which is a whole
                        ' number of cell widths. So a line start sits on the grid's left edge, and
                        ' the down-right legs of earlier starts reach into the window.
                        Dim mi As Image = DrawMi(xLen, yLen, xNum, yNum)
                        ReG.DrawImage(mi, New Rectangle(x, y, xLen, yLen), New Rectangle(mi.Width / 3, 0, xLen, yLen), GraphicsUnit.Pixel)
                        mi.Dispose()
                    Case 2 '有线格
                        For i As Integer = 0 To yNum
                            ReG.DrawLine(dPen, x, y + i * NowGongju.GSize.Height, xLen + x, y + i * NowGongju.GSize.Height)
                        Next
                        For i As Integer = 0 To xNum
                            ReG.DrawLine(dPen, x + i * NowGongju.GSize.Width, y, x + i * NowGongju.GSize.Width, yLen + y)
                        Next
                    Case 3 '写线
                        Trace.Write("Shuxie=" & _Shuxie)
                        ' Shuxie 0 draws only horizontal rules plus the left and right edges.
                        ' Shuxie 1 draws only vertical rules plus the top and bottom edges. Any
                        ' other Shuxie draws nothing here.
                        Select Case _Shuxie
                            Case 0 '//竖写
                                For i As Integer = 0 To yNum
                                    ReG.DrawLine(dPen, x, y + i * NowGongju.GSize.Height, xLen + x, y + i * NowGongju.GSize.Height)
                                Next
                                ReG.DrawLine(dPen, x, y, x, y + yLen)
                                ReG.DrawLine(dPen, x + xLen, y, x + xLen, y + yLen)
                            Case 1 '//横写
                                For i As Integer = 0 To xNum
                                    ReG.DrawLine(dPen, x + i * NowGongju.GSize.Width, y, x + i * NowGongju.GSize.Width, yLen + y)
                                Next
                                ReG.DrawLine(dPen, x, y, x + xLen, y)
                                ReG.DrawLine(dPen, x, y + yLen, x + xLen, y + yLen)
                        End Select
                        Exit Select
                End Select
                '//外边框
                Dim oPen As New Drawing.Pen(Drawing.Color.Black, 5) '预定义
                ' The 5-pixel border, in the grid colour, sits 8 pixels outside the grid on every
                ' side, which is why 16 is added to the width and height.
                oPen.Color = mBrush.Color
                oPen.DashStyle = DashStyle.Solid
                ReG.DrawRectangle(oPen, New Rectangle(x - 8, y - 8, xLen + 16, yLen + 16))

                ' The footer line is drawn 16 pixels below the grid, with fBrush, in the first
                ' family of LsFonts at 72 pixels.
                Dim wFont As Font = New Font(LsFonts.Families(0), 72, FontStyle.Regular, GraphicsUnit.Pixel)
                ReG.DrawString("易字帖-字帖生成打印软件  http://www.copybook.example",
                               wFont, fBrush, New PointF(x, y + yLen + 16))

            End Using
        Catch ex As Exception
            Trace.Write(ex.ToString)
        End Try

        Return ReBmp
    End Function

    Private Function DrawMi(ByVal w As Integer, ByVal h As Integer, ByVal xn As Integer, ByVal yn As Integer) As Image
        Dim kuan As Integer = NowGongju.GSize.Width
        ' nn counts line starts along the strip: three times the cells along the longer side,
        ' since the strip is three times that side long. For example, w 600, h 800, yn 4 and cell
        ' width 200 give nn = 12 and Nw = 2400, so starts run 0, 200 … 2400.
        Dim nn As Integer = IIf(w > h, 3 * xn, 3 * yn)
        Trace.Write("w=" & w & vbCrLf)
        Dim Nw As Integer = IIf(w > h, 3 * w, 3 * h)
        Trace.Write("Nw=" & Nw & vbCrLf)
        ' The bitmap height equals the grid height h, so a 45-degree leg from the top edge reaches
        ' the bottom after moving h sideways.
        Dim mBmp As New Bitmap(Nw, h, Drawing.Imaging.PixelFormat.Format32bppArgb)
        Dim mG As Graphics = Graphics.FromImage(mBmp)

        Try
            '//虚线
            Dim xxPen As New Drawing.Pen(Drawing.Color.Black)
            ' Uses the same dashArray as the grid's centre lines, but this pen stays black rather
            ' than taking mBrush's colour.
            xxPen.DashStyle = DashStyle.Custom
            xxPen.DashPattern = dashArray
            For i As Integer = 0 To nn
                '这里是画两条对于对角线对称的线。必须成对画出来，从{0,0}到{h,h}，和从{0,0}到{-h,h}，但是后者没有显示，幸好有对称性，用一个补充就行了
                Dim pa As Point = New Point(i * kuan, 0)
                Dim pb As Point = New Point(i * kuan + h, h)
                Dim pc As Point = New Point(i * kuan - h, h)
                mG.DrawLine(xxPen, pa, pb)
                mG.DrawLine(xxPen, pa, pc)
            Next
        Catch ex As Exception

        End Try
        mG.Dispose()

        Return mBmp
    End Function

    ''' <summary>
    ''' 生成文字图片，不需要在分页，最后再分页
    ''' </summary>
    Private Function DrawTxt(ByVal w As Integer, ByVal h As Integer, ByVal xnum As Integer, ByVal ynum As Integer, ByVal mBrush As Drawing.Brush) As Image
        ' One page holds xnum * ynum characters, and the + 1 always adds a page. For example, 24
        ' characters on a 3 × 4 grid give Int(2) + 1 = 3 pages, the last one empty. Empty text
        ' gives 1 page.
        Dim PageNum As Integer = Int(Len(Wenzi) / (xnum * ynum)) + 1
        Dim gFontSize As Integer = NowGongju.Fsize.Width
        Dim xp As Integer = 0, yp As Integer = 0
        Trace.Write(vbCrLf & "PageNum=" & PageNum)

        ' For grid styles the image grows along the reading direction, matching how Draw slices
        ' it. Shuxie 0 stacks PageNum grid heights, and Shuxie 1 lines up PageNum grid widths.
        Select Case _Dige
            Case 0, 1, 2
                Select Case _Shuxie
                    Case 0
                        h = PageNum * h
                    Case 1
                        w = PageNum * w
                End Select
            Case 3
                Select Case _Shuxie
                    Case 0
                        ' Writing lines replace square cells with text columns Fsize.Width + 50
                        ' wide, and the column count and page count are recomputed from that
                        ' width.
                        gFontSize = NowGongju.Fsize.Width + 50 '两字的宽度不一样，这里是考虑单行的示例字体大小
                        xnum = Int(w / gFontSize)
                        ' For example, w 2000 and a column width of 150 give xnum = 13 and xp =
                        ' (2000 − 1950) / 2 = 25, centring the leftover 50 pixels.
                        xp = (w - xnum * gFontSize) / 2
                        ' Unlike the first estimate, an exact multiple adds no extra page here.
                        ' With 13 × 2 per page, 26 characters give 1 page and 27 give 2.
                        If Len(_Wenzi) Mod (xnum * ynum) = 0 Then
                            PageNum = Int(Len(Wenzi) / (xnum * ynum))
                        Else
                            PageNum = Int(Len(Wenzi) / (xnum * ynum)) + 1
                        End If
                        h = PageNum * h
                    Case 1
                        ' Same scheme for Shuxie 1, stepping down by Fsize.Width + 100 and
                        ' centring the remainder with yp.
                        gFontSize = NowGongju.Fsize.Width + 100
                        ynum = Int(h / gFontSize)
                        yp = (h - ynum * gFontSize) / 2
                        If Len(_Wenzi) Mod (xnum * ynum) = 0 Then
                            PageNum = Int(Len(Wenzi) / (xnum * ynum))
                        Else
                            PageNum = Int(Len(Wenzi) / (xnum * ynum)) + 1
                        End If
                        w = PageNum * w
                End Select
        End Select

        ' Sized for all pages at once; Draw crops it page by page.
        Dim tBmp As New Bitmap(w, h, Drawing.Imaging.PixelFormat.Format32bppArgb)
        Dim tG As Graphics = Graphics.FromImage(tBmp)
        ' StringSize is the em size used only for outlines (Yangshi 1). It follows the reduced
        ' font size only for Gongju 2 with Shuti 0 or 2, and otherwise stays Fsize.Width.
        Dim StringSize As Integer = NowGongju.Fsize.Width
        Dim tFont As New Font("", 12) '默认字体

        ' The font family comes from Gongju and Shuti, sized in pixels with per-family reductions.
        ' A pair not listed keeps the 12-point default font created above.
        Select Case Me.Gongju
            Case 0 '硬笔
                Select Case Shuti
                    Case 0
                        tFont = New Font(YKFonts.Families(0), NowGongju.Fsize.Width - 10, FontStyle.Regular, GraphicsUnit.Pixel)
                    Case 1
                        tFont = New Font(YXKFonts.Families(0), NowGongju.Fsize.Width, FontStyle.Regular, GraphicsUnit.Pixel)
                    Case 2
                        tFont = New Font(YXFonts.Families(0), NowGongju.Fsize.Width - 45, FontStyle.Regular, GraphicsUnit.Pixel)
                    Case 3
                        tFont = New Font(LsFonts.Families(0), NowGongju.Fsize.Width, FontStyle.Regular, GraphicsUnit.Pixel)
                End Select
            Case 1 '软笔
                Select Case Shuti
                    Case 0
                        tFont = New Font(RKFonts.Families(0), NowGongju.Fsize.Width, FontStyle.Regular, GraphicsUnit.Pixel)
                    Case 2
                        tFont = New Font(RXFonts.Families(0), NowGongju.Fsize.Width, FontStyle.Regular, GraphicsUnit.Pixel)
                    Case 1
                        tFont = New Font(RXKFonts.Families(0), NowGongju.Fsize.Width, FontStyle.Regular, GraphicsUnit.Pixel)
                    Case 3
                        tFont = New Font(LsFonts.Families(0), NowGongju.Fsize.Width, FontStyle.Regular, GraphicsUnit.Pixel)
                End Select
            Case 2 '毛笔
                Select Case Shuti
                    Case 0
                        tFont = New Font(MKFonts.Families(0), NowGongju.Fsize.Width - 120, FontStyle.Regular, GraphicsUnit.Pixel)
                        StringSize = NowGongju.Fsize.Width - 120
                    Case 2
                        tFont = New Font(MXFonts.Families(0), NowGongju.Fsize.Width - 80, FontStyle.Regular, GraphicsUnit.Pixel)
                        StringSize = NowGongju.Fsize.Width - 80
                    Case 1
                        tFont = New Font(MXKFonts.Families(0), NowGongju.Fsize.Width, FontStyle.Regular, GraphicsUnit.Pixel)
                    Case 3
                        tFont = New Font(LsFonts.Families(0), NowGongju.Fsize.Width, FontStyle.Regular, GraphicsUnit.Pixel)
                End Select
        End Select

        ' Centring both ways puts each glyph in the middle of its rectangle, whatever the
        ' rectangle's width.
        Dim sf As StringFormat = New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        tG.SmoothingMode = SmoothingMode.HighQuality
        tG.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        Dim ra As RectangleF
        For i As Integer = 0 To Len(_Wenzi) - 1
            Select Case _Dige
                Case 0, 1, 2
                    Select Case _Shuxie
                        Case 0
                            Trace.Write(vbCrLf & "工具=" & _Gongju)
                            ' The layout is row-major: column i Mod xnum and row Int(i / xnum), so
                            ' i = 7 with xnum = 3 gives column 1, row 2. The row step is
                            ' GSize.Width, and the extra downward shift (100, 80, 20 or 25)
                            ' depends on Gongju and Shuti.
                            Select Case _Gongju
                                Case 2 '毛笔
                                    Select Case _Shuti
                                        Case 1
                                            ra = New Rectangle((i Mod xnum) * NowGongju.GSize.Width, Int(i / xnum) * NowGongju.GSize.Width + 80, NowGongju.GSize.Width, NowGongju.GSize.Height)
                                        Case 3
                                            ra = New Rectangle((i Mod xnum) * NowGongju.GSize.Width, Int(i / xnum) * NowGongju.GSize.Width + 20, NowGongju.GSize.Width, NowGongju.GSize.Height)
                                        Case Else
                                            ra = New Rectangle((i Mod xnum) * NowGongju.GSize.Width, Int(i / xnum) * NowGongju.GSize.Width + 100, NowGongju.GSize.Width, NowGongju.GSize.Height)
                                    End Select
                                Case 1 '软笔
                                    Select Case Shuti
                                        Case 1, 2
                                            ra = New Rectangle((i Mod xnum) * NowGongju.GSize.Width, Int(i / xnum) * NowGongju.GSize.Width + 25, NowGongju.GSize.Width, NowGongju.GSize.Height)
                                        Case Else
                                            ra = New Rectangle((i Mod xnum) * NowGongju.GSize.Width, Int(i / xnum) * NowGongju.GSize.Width, NowGongju.GSize.Width, NowGongju.GSize.Height)
                                    End Select
                                Case 0 '硬笔
                                    Select Case Shuti
                                        Case 1, 2
                                            ra = New Rectangle((i Mod xnum) * NowGongju.GSize.Width, Int(i / xnum) * NowGongju.GSize.Width + 25, NowGongju.GSize.Width, NowGongju.GSize.Height)
                                        Case Else
                                            ra = New Rectangle((i Mod xnum) * NowGongju.GSize.Width, Int(i / xnum) * NowGongju.GSize.Width, NowGongju.GSize.Width, NowGongju.GSize.Height)
                                    End Select
                                Case Else
                                    ra = New Rectangle((i Mod xnum) * NowGongju.GSize.Width, Int(i / xnum) * NowGongju.GSize.Width, NowGongju.GSize.Width, NowGongju.GSize.Height)
                            End Select
                        Case 1
                            ' Columns fill from the right, and q is the last cell index of the
                            ' whole image. With xnum 3, ynum 4 and 2 pages, q = 23. i = 0 lands in
                            ' column Int(23/4) = 5 (the rightmost of six), row 0; i = 3 stays in
                            ' column 5, row 3; i = 4 moves to column Int(19/4) = 4, row 0.
                            Dim q As Integer = ynum * xnum * PageNum - 1
                            ra = New Rectangle(Int((q - i) / ynum) * NowGongju.GSize.Width, Int(i Mod ynum) * NowGongju.GSize.Width, NowGongju.GSize.Width, NowGongju.GSize.Height)
                    End Select
                Case 3
                    Select Case _Shuxie
                        Case 0
                            ' Characters sit in centred text columns gFontSize wide, offset by xp,
                            ' with one row per cell height.
                            ra = New Rectangle(xp + (i Mod xnum) * gFontSize, Int(i / xnum) * NowGongju.GSize.Height, gFontSize, NowGongju.GSize.Height)
                        Case 1
                            Dim q As Integer = ynum * xnum * PageNum - 1
                            ' As in the grid case, columns fill from the right, but rows step by
                            ' gFontSize from the centring offset yp.
                            ra = New Rectangle(Int((q - i) / ynum) * NowGongju.GSize.Width, yp + Int(i Mod ynum) * gFontSize, NowGongju.GSize.Width, gFontSize)
                    End Select
                Case Else
                    ra = New Rectangle((i Mod xnum) * NowGongju.GSize.Width, Int(i / xnum) * NowGongju.GSize.Width, NowGongju.GSize.Width, NowGongju.GSize.Height)
            End Select
            ' Yangshi 0 fills each glyph with fBrush, and Yangshi 1 traces its outline with a pen
            ' of fBrush's colour. Any other value leaves the text image blank. Mid is 1-based, so
            ' character i is Mid(_Wenzi, i + 1, 1).
            Select Case _Yangshi
                Case 0
                    tG.DrawString(Mid(_Wenzi, i + 1, 1), tFont, fBrush, ra, sf)
                Case 1
                    ' The outline uses StringSize as its em size, which matches tFont only where
                    ' the font choice above set StringSize too or kept Fsize.Width unchanged.
                    Using mGP As GraphicsPath = GetStringPath(Mid(_Wenzi, i + 1, 1), StringSize, ra, tFont, sf)
                        tG.SmoothingMode = SmoothingMode.HighQuality
                        Using oPen As New Pen(fBrush.Color)
                            tG.DrawPath(oPen, mGP) '// 轮廓线  
                        End Using
                    End Using
            End Select
        Next

        Try
            tBmp.Save("D:\PicTemp\txt.png")
        Catch ex As Exception
        End Try
        tG.Dispose()

        Return tBmp
    End Function

    ''' <summary>
    ''' 获取文字的外形，然后填充
    ''' </summary>
    ''' <param name="s">要处理的文字</param>
    ''' <param name="tSize">文字大小</param>
    ''' <param name="rect">在画布上的布置</param>
    ''' <param name="font">使用的字体</param>
    ''' <param name="format">文字格式，平铺排列遵从最大的可见字符</param>
    ''' <remarks>GraphicsPath构造需要一大串，多用于表格，不适用此处</remarks>
    Private Function GetStringPath(ByVal s As String, ByVal tSize As Integer, ByVal rect As RectangleF, ByVal font As Font, ByVal format As StringFormat) As GraphicsPath
        Dim path As New GraphicsPath
        ' AddString takes the em size from tSize rather than from the font, and lays the glyph out
        ' inside rect using the given format. The caller owns and disposes the returned path.
        path.AddString(s, font.FontFamily, font.Style, tSize, rect, format)
        Return path
    End Function


End Class
