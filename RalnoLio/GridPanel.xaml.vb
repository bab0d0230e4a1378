' A WPF copybook page that lays StrBox cells in MainGrid, one character per cell, framed by a
' title, a footnote and FootUrl, with settings for page size, orientation, ruling, font, hollow
' text and opacity, plus bitmap export. Most setters store a backing field and then push the value
' onto every existing cell, rebuild the grid through Init, re-lay the labels through SetTag, or
' redistribute Text through SetTxt. Init is reached from the XyNum and ShuXie setters (and through
' XyNum from Fangxiang); it recreates every cell from the stored fields and ends with SetTag and
' SetTxt. DigeGrid and Kongxinzi hold the current ruling and outline settings that Init copies
' into new cells. Cell loops create a DoEvents object per step and forward any True from its ReEv
' event as ReEve.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
<Serializable()>
Public Class GridPanel
    Inherits UserControl
    Implements ICloneable


    ''' <summary>
    ''' Raised only from DoE_ReEv, and only with True, when a DoEvents object created in a cell loop
    ''' reports True.
    ''' </summary>
    Public Event ReEve(b As Boolean)

    ''' <summary>
    ''' Xnum is the column count and Ynum the row count; setting it recreates every cell through
    ''' Init.
    ''' </summary>
    Public Property XyNum As CyvoTo.XYN
        Get
            Return _XyNum
        End Get
        Set(value As CyvoTo.XYN)
            _XyNum = value
            Init(MainGrid)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 12 columns by 16 rows, the portrait layout.
    ''' </summary>
    Private _XyNum As New CyvoTo.XYN(12, 16)

    ''' <summary>
    ''' Set by InitRows to how many row definitions exceeded the requested count before trimming.
    ''' </summary>
    Dim DelColNum As Integer = 0
    ''' <summary>
    ''' Holds the current ruling: Waixian is the outer border applied to Neixian, Neixin each cell's
    ''' border thickness, and Mige and Tiange the guide-line visibilities; written by the Dige and
    ''' ShuXie setters.
    ''' </summary>
    Dim DigeGrid As New GridBorder
    ''' <summary>
    ''' Holds the outline width (KxLine) and fill (Foreground) that Kongxin writes and Init copies
    ''' into each new cell.
    ''' </summary>
    Dim Kongxinzi As New StrKongxin
    ''' <summary>
    ''' A4纸大小
    ''' </summary>
    Public ISOA4 As System.Printing.PageMediaSize =
New System.Printing.PageMediaSize(System.Printing.PageMediaSizeName.ISOA4, 210 / 25.4 * 96, 297 / 25.4 * 96)


    ''' <summary>
    ''' 纸张大小
    ''' </summary>
    Public Property Psize As System.Windows.Size
        Get
            ' Reports the rendered size, which is zero until layout runs, while SetTag and
            ' Fangxiang work from the stored _Psize.
            Return Me.RenderSize
        End Get
        Set(value As System.Windows.Size)
            ' Label margins depend on the free space around the grid, so the labels are re-laid
            ' after the size changes.
            Me.Width = value.Width
            Me.Height = value.Height
            _Psize = value
            SetTag()
        End Set
    End Property
    ''' <summary>
    ''' ISOA4 is declared above, so it is already set here.
    ''' </summary>
    Private _Psize As System.Windows.Size = New Size(ISOA4.Width, ISOA4.Height)

    ''' <summary>
    ''' 字体
    ''' </summary>
    Public Property FontF As FontFamily
        Get
            Return _FontF
        End Get
        Set(value As FontFamily)
            _FontF = value
            ' Updates only existing cells, since Init gives later cells _FontF; SetTag follows
            ' because the title and footnote also use this font.
            For Each item As StrBox In MainGrid.Children
                item.FontFamily = value
            Next
            SetTag()
        End Set
    End Property
    Private _FontF As FontFamily = New FontFamily()

    ''' <summary>
    ''' 每个框的大小
    ''' </summary>

    Public Property Csize As Size
        Get
            Return _Csize
        End Get
        Set(value As Size)
            _Csize = value
            ' SetTag then recomputes label margins, which depend on the grid's total size of
            ' Xnum*Width by Ynum*Height.
            For Each item As StrBox In MainGrid.Children
                item.Width = value.Width
                item.Height = value.Height
            Next
            SetTag()
        End Set
    End Property
    Private _Csize As Size

    Public Property Weiyi As Thickness
        Get
            Return _Weiyi
        End Get
        Set(value As Thickness)
            _Weiyi = value
            For Each item As StrBox In MainGrid.Children
                item.Weiyi = value
            Next
        End Set
    End Property
    Private _Weiyi As Thickness
    ''' <summary>
    ''' 当前排号
    ''' </summary>
    Public Property Pnum As Integer
        Get
            Return _Pnum
        End Get
        Set(value As Integer)
            ' Pnum is a zero-based page index: SetTxt shifts every cell by Pnum*Xnum*Ynum
            ' characters, so with 12×16 cells page 1 starts at the 193rd character.
            _Pnum = value
            SetTxt(_Text)
        End Set
    End Property

    Private _Pnum As Integer = 0

    ''' <summary>
    ''' 字符串文字
    ''' </summary>
    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(value As String)
            ' Only the slice for the current page is shown; cells past the end of the text stay
            ' blank.
            _Text = value
            SetTxt(value)
        End Set
    End Property
    Private _Text As String
    ''' <summary>
    ''' 方向：
    ''' true 横向
    ''' false 纵向
    ''' </summary>
    Public Property Fangxiang As Boolean
        Get
            Return _Fangxiang
        End Get
        Set(value As Boolean)
            _Fangxiang = value
            ' True forces landscape: the longer side becomes the width and the larger count
            ' becomes Xnum, e.g. 793.7×1122.5 with 12×16 becomes 1122.5×793.7 with 16×12; False
            ' does the reverse.
            If value Then
                Psize = New Size(Math.Max(_Psize.Height, _Psize.Width), Math.Min(_Psize.Height, _Psize.Width))
                XyNum = New CyvoTo.XYN(Math.Max(_XyNum.Xnum, _XyNum.Ynum), Math.Min(_XyNum.Xnum, _XyNum.Ynum))
            Else
                Psize = New Size(Math.Min(_Psize.Height, _Psize.Width), Math.Max(_Psize.Height, _Psize.Width))
                XyNum = New CyvoTo.XYN(Math.Min(_XyNum.Xnum, _XyNum.Ynum), Math.Max(_XyNum.Xnum, _XyNum.Ynum))
            End If
            ' The XyNum setter above has already rebuilt the cells; this re-applies the ruling and
            ' refills the text. Only max and min of the stored values are used, so setting the
            ' same orientation twice changes nothing.
            Dige = _Dige
            SetTxt(_Text)
        End Set
    End Property

    Private _Fangxiang As Boolean = True

    ''' <summary>
    ''' 顺序:
    ''' true 按行，从左到右
    ''' false 按列，从右到左
    ''' </summary>
    Public Property ShuXie As Boolean
        Get
            Return _ShuXie
        End Get
        Set(value As Boolean)
            _ShuXie = value
            ' In row-line mode 3, row order draws each cell's top edge plus left, right and bottom
            ' outer edges, while column order draws each cell's left edge plus top, right and
            ' bottom outer edges; other modes ignore ShuXie.
            If _Dige = 3 Then
                If Not value Then
                    DigeGrid.Waixian = New Thickness(0, 1, 1, 1)
                    DigeGrid.Neixin = New Thickness(1, 0, 0, 0)
                Else
                    DigeGrid.Waixian = New Thickness(1, 0, 1, 1)
                    DigeGrid.Neixin = New Thickness(0, 1, 0, 0)
                End If
            End If
            ' The rebuild gives cells the new Neixin, and its SetTxt call reorders the characters.
            Init(MainGrid)
        End Set
    End Property

    Private _ShuXie As Boolean = True

    ''' <summary>
    ''' OldDige and NewDige track the ruling family, 0 for boxed modes 0–2 and 1 for row lines, so
    ''' DigeRe records whether the last Dige assignment switched family.
    ''' </summary>
    Private OldDige As Integer = 0

    Private NewDige As Integer = 0

    Private DigeRe As Boolean = False
    ''' <summary>
    ''' 格子线
    ''' 0 田字格
    ''' 1 米字格
    ''' 2 方格
    ''' 3 行线
    ''' </summary>
    Public Property Dige As Integer
        Get
            Return _Dige
        End Get
        Set(value As Integer)
            _Dige = value
            ' Only DigeGrid changes here; existing cells get the new Neixin, Mige and Tiange only
            ' when Init recreates them. A value outside 0–3 changes only _Dige and leaves DigeRe
            ' False.
            Select Case value
                ' Modes 0–2 share the same borders and differ only in guide layers: 1 shows Mige
                ' and Tiange, 0 only Tiange, 2 neither.
                Case 1
                    DigeGrid.Waixian = New Thickness(0, 0, 1, 1)
                    DigeGrid.Neixin = New Thickness(1, 1, 0, 0)
                    DigeGrid.Mige = Visibility.Visible
                    DigeGrid.Tiange = Visibility.Visible
                    NewDige = 0
                Case 0
                    DigeGrid.Waixian = New Thickness(0, 0, 1, 1)
                    DigeGrid.Neixin = New Thickness(1, 1, 0, 0)
                    DigeGrid.Mige = Visibility.Hidden
                    DigeGrid.Tiange = Visibility.Visible
                    NewDige = 0
                Case 2
                    DigeGrid.Waixian = New Thickness(0, 0, 1, 1)
                    DigeGrid.Neixin = New Thickness(1, 1, 0, 0)
                    DigeGrid.Mige = Visibility.Hidden
                    DigeGrid.Tiange = Visibility.Hidden
                    NewDige = 0
                Case 3
                    If _ShuXie Then
                        DigeGrid.Waixian = New Thickness(1, 0, 1, 1)
                        DigeGrid.Neixin = New Thickness(0, 1, 0, 0)
                        DigeGrid.Mige = Visibility.Hidden
                        DigeGrid.Tiange = Visibility.Hidden
                    Else
                        DigeGrid.Waixian = New Thickness(0, 1, 1, 1)
                        DigeGrid.Neixin = New Thickness(1, 0, 0, 0)
                        DigeGrid.Mige = Visibility.Hidden
                        DigeGrid.Tiange = Visibility.Hidden
                    End If
                    NewDige = 1
            End Select
            ' E.g. going from 2 to 3 gives NewDige 1 against OldDige 0, so DigeRe is True; going
            ' from 0 to 2 leaves it False.
            DigeRe = OldDige <> NewDige


            OldDige = NewDige

        End Set
    End Property

    Private _Dige As Integer = 0

    Public Property Fsize As Double
        Get
            Return _Fsize
        End Get
        Set(value As Double)
            _Fsize = value
            For Each inp As StrBox In MainGrid.Children
                inp.FontSize = value
            Next
        End Set
    End Property

    Private _Fsize As Double = 60

    Private _Kongxin As Boolean

    ''' <summary>
    ''' 设置空心
    ''' </summary>
    Public Property Kongxin As Boolean
        Get
            Return _Kongxin
        End Get
        Set(value As Boolean)
            _Kongxin = value
            ' True gives a 0.3 outline with a white fill for hollow characters, and False removes
            ' the outline and fills black; both go into Kongxinzi so later rebuilds keep them.
            If value Then
                Kongxinzi.KxLine = 0.3
                Kongxinzi.Foreground = New SolidColorBrush(Color.FromArgb(255, 255, 255, 255))
            Else
                Kongxinzi.KxLine = 0
                Kongxinzi.Foreground = New SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 0, 0, 0))
            End If
            Dim m As New DoEvents
            AddHandler m.ReEv, AddressOf DoE_ReEv
            For Each inp As StrBox In MainGrid.Children
                inp.Kongxin = Kongxinzi.KxLine
                inp.Foreground = Kongxinzi.Foreground
                m.DoEvents()
            Next
        End Set
    End Property

    Private Sub InitRows(rowCount As Integer, ByVal g As Grid)
        Dim N As Integer = g.RowDefinitions.Count
        ' Appends the missing rows; the loop does not run when N already reaches rowCount.
        For i = N To rowCount - 1
            Dim rd As New RowDefinition
            rd.Height = New GridLength()
            g.RowDefinitions.Add(rd)
        Next
        DelColNum = g.RowDefinitions.Count - rowCount
        If g.RowDefinitions.Count > rowCount Then
            ' VB evaluates For bounds once, so this runs Count-rowCount times, e.g. 16 rows
            ' trimmed to 12 runs r=13..16 and removes four from the front.
            For r As Integer = rowCount + 1 To g.RowDefinitions.Count
                g.RowDefinitions.RemoveAt(0)
            Next
        End If

    End Sub

    Private Sub InitColumns(colCount As Integer, ByVal g As Grid)
        Dim N As Integer = g.ColumnDefinitions.Count
        For i = N To colCount - 1
            Dim cd As New ColumnDefinition
            cd.Width = New GridLength()
            g.ColumnDefinitions.Add(cd)
        Next
        ' Uses the same add-then-trim scheme as InitRows, without recording the surplus.
        If g.ColumnDefinitions.Count > colCount Then
            For r As Integer = colCount + 1 To g.ColumnDefinitions.Count
                g.ColumnDefinitions.RemoveAt(0)
            Next
        End If
    End Sub

    ''' <summary>
    ''' 初始化表格
    ''' </summary>
    Private Sub Init(ByVal g As Grid, Optional ByVal d As Boolean = False)
        ' Definitions are resized first so the row and column indices set below are in range; all
        ' old cells are then discarded.
        InitRows(_XyNum.Ynum, g)
        InitColumns(_XyNum.Xnum, g)
        g.Children.Clear()
        ' Passing d=True keeps DigeGrid as it is instead of re-running the Dige setter.
        If Not d Then
            Dige = _Dige
        End If

        Neixian.BorderThickness = DigeGrid.Waixian
        For i As Integer = 0 To _XyNum.Ynum - 1
            ' Creates cells row by row, with i as the row and j as the column.
            For j As Integer = 0 To _XyNum.Xnum - 1
                Dim inp As New StrBox
                inp.Width = _Csize.Width
                inp.Height = _Csize.Height

                inp.FontFamily = _FontF
                inp.FontSize = _Fsize
                inp.Kongxin = Kongxinzi.KxLine
                inp.Foreground = Kongxinzi.Foreground

                inp.BorderThickness = DigeGrid.Neixin
                inp.Mige = DigeGrid.Mige
                inp.Tiange = DigeGrid.Tiange

                MainGrid.Children.Add(inp)

                Grid.SetColumn(inp, j)
                Grid.SetRow(inp, i)

                Dim m As New DoEvents
                AddHandler m.ReEv, AddressOf DoE_ReEv
                m.DoEvents()
            Next
        Next
        ' A final DoEvents call follows the per-cell ones; SetTag and SetTxt then place the labels
        ' and fill the characters.
        Dim n As New DoEvents
        AddHandler n.ReEv, AddressOf DoE_ReEv
        n.DoEvents()
        SetTag()
        SetTxt(_Text)
    End Sub

    ''' <summary>
    ''' Removes only the first row definition and leaves the cells, XyNum and the text mapping
    ''' unchanged.
    ''' </summary>
    Public Sub DelRow()
        MainGrid.RowDefinitions.RemoveAt(0)
    End Sub

    ''' <summary>
    ''' 设置文字
    ''' </summary>
    ''' <param name="str"></param>
    Public Sub SetTxt(ByVal str As String)
        Neixian.BorderThickness = DigeGrid.Waixian
        For Each inp As StrBox In MainGrid.Children
            Try
                Dim n As Integer = 0
                If _ShuXie Then
                    ' Row order, left to right: page offset + row*columns + column + 1, e.g. page
                    ' 0, row 2, column 3 of a 12-column grid gives 2*12+3+1 = 28.
                    n = Pnum * _XyNum.Xnum * _XyNum.Ynum + Grid.GetRow(inp) * MainGrid.ColumnDefinitions.Count + Grid.GetColumn(inp) + 1
                Else
                    ' Column order, right to left: the rightmost column counts first, so with 16
                    ' rows, row 3 of the rightmost column gives 4 and row 0 of the next column to
                    ' the left gives 17.
                    n = Pnum * _XyNum.Xnum * _XyNum.Ynum + (MainGrid.ColumnDefinitions.Count - Grid.GetColumn(inp) - 1) * MainGrid.RowDefinitions.Count + Grid.GetRow(inp) + 1

                End If
                ' Mid is 1-based; any cell past the text, which is every cell when the text is
                ' Nothing because Len gives 0, gets an empty string.
                If n > Len(str) Then
                    inp.Input = ""
                Else
                    inp.Input = Mid(str, n, 1)

                End If

            Catch ex As Exception
                ' A failure on one cell is traced and the loop goes on with the rest.
                Trace.WriteLine(ex.Message)
            End Try
            Dim m As New DoEvents
            AddHandler m.ReEv, AddressOf DoE_ReEv
            m.DoEvents()
        Next
    End Sub
    ''' <summary>
    ''' One handler serves every DoEvents object; False results are dropped.
    ''' </summary>
    Private Sub DoE_ReEv(ByVal b As Boolean)
        If b Then
            RaiseEvent ReEve(b)
        End If

    End Sub
    ''' <summary>
    ''' 设置透明度
    ''' </summary>
    ''' <param name="v"></param>
    Public Sub SetDigeOP(ByVal v As Integer)
        ' v is a percentage: cells get v/100 and the borders an alpha of v/100*255, e.g. 50 gives
        ' 127.5, which the Byte conversion rounds to 128. The borders are set inside the loop, so
        ' with no cells they keep their old brush.
        For Each i As StrBox In MainGrid.Children
            Try
                i.Dige = v / 100
                MainBorder.BorderBrush = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(v / 100 * 255, 0, 0, 0))
                Neixian.BorderBrush = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(v / 100 * 255, 0, 0, 0))
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' 设置文字透明度
    ''' </summary>
    ''' <param name="v"></param>
    Public Sub SetWenziOP(ByVal v As Integer)
        ' Takes the same 0–100 percentage as SetDigeOP but applies it only to each cell's WenziOp.
        For Each i As StrBox In MainGrid.Children
            Try
                i.WenziOp = v / 100

            Catch ex As Exception
            End Try
        Next
    End Sub

    Private Sub GridPanel_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

    End Sub


    Private Sub CharBox_Loaded(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub CharBox_Loaded_1(sender As Object, e As RoutedEventArgs)

    End Sub

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.Width = ISOA4.Width
        Me.Height = ISOA4.Height
        ' 0.5*120 gives 60×60 cells. Init is not called here, so the grid is built once XyNum,
        ' ShuXie or Fangxiang is set.
        Csize = New Size(0.5 * 120, 0.5 * 120)
        Dige = 0  '初始化格子设置


    End Sub

    ''' <summary>
    ''' 正比深克隆
    ''' </summary>
    ''' <returns></returns>
    Public Function DeepClone() As GridPanel
        ' Round-trips the whole control through BinaryFormatter and returns Nothing if the result
        ' is not a GridPanel.
        Dim newobj As GridPanel = Nothing
        '创建一个内存流
        Using ms As Stream = New MemoryStream()
            '创建二进制解释器
            Dim bf As BinaryFormatter = New BinaryFormatter()
            '将自己系列化进入内存流，对于要系列化的类必须加 SeriAlizAble 标识
            bf.Serialize(ms, Me)
            '将内存流的指针移动到内存流的开始位置，方便后续操作
            ms.Seek(0, SeekOrigin.Begin)
            '从内存流反系列化得到新的类型，将内存流的内容转化成自定义类型。
            '反系列化的时候不调用类型的任何构造函数
            newobj = TryCast(bf.Deserialize(ms), GridPanel)
        End Using
        Return newobj

    End Function

    ''' <summary>
    ''' 浅克隆
    ''' </summary>
    ''' <returns></returns>
    Public Function Clone() As Object Implements ICloneable.Clone
        ' The copy shares reference fields such as DigeGrid and Kongxinzi with the original.
        Return Me.MemberwiseClone()
    End Function
    ''' <summary>
    ''' 保存图片到exe目录的 我的字帖文件夹
    ''' </summary>
    ''' <param name="id"></param>
    Public Sub SaveImg(ByVal id As Integer)
        ' The name has one-second resolution, so two saves in the same second get the same name.
        Dim n As String = Format(Now, "yyyyMMddHHmmss")
        Dim bt As New GridToBmp
        ' A non-positive id returns before anything is rendered; otherwise id is not used.
        If id <= 0 Then
            Exit Sub
        End If
        bt.RenderVisualToBitmap(System.AppDomain.CurrentDomain.BaseDirectory + "\我的字帖\" + n + ".png ", NewZitie, 300)
    End Sub
    ''' <summary>
    ''' 保存内存图片
    ''' </summary>
    ''' <returns></returns>
    Public Function SaveMem() As System.Drawing.Bitmap
        Dim bt As New GridToBmp
        ' Renders the same NewZitie visual with the same 300 argument as the file savers, but
        ' returns the bitmap instead of writing a file.
        Return bt.BitmapImage2Bitmap(NewZitie, 300)

    End Function


    ''' <summary>
    ''' 保存图片，并创建所需的文件夹
    ''' </summary>
    ''' <param name="p"></param>
    ''' <param name="path"></param>
    Public Sub SaveBtm(ByVal p As String, ByVal path As String)
        Dim bt As New GridToBmp
        Dim M As New CyvoTo.Ford
        ' The folder path is built before rendering so the file can be written into it.
        M.BuildMoreFord(path)


        bt.RenderVisualToBitmap(path + "\" + p + ".png ", NewZitie, 300)
    End Sub

    Public Property SetLab As String
        Get
            Return _SetLab
        End Get
        Set(value As String)
            ' The text appears in Footnote after the 本页字体 prefix, and SetTag redoes the whole
            ' label layout to show it.
            _SetLab = value
            SetTag()
        End Set
    End Property

    Private _SetLab As String = ""
    Private TagisFinished As Boolean = True
    Private Sub SetTag()

        ' This is the free space on each side of the grid after taking off 20. With A4 portrait
        ' (about 793.7×1122.5) and 12×16 boxes of 60, widthX ≈ 26.9 and heightY ≈ 71.3, so the
        ' labels go above and below the grid.
        Dim widthX As Double = (_Psize.Width - _XyNum.Xnum * _Csize.Width - 20) / 2
        Dim heightY As Double = (_Psize.Height - _XyNum.Ynum * _Csize.Height - 20) / 2

        ' Labels go horizontally above and below when the side gap is smaller, and vertically at
        ' the sides otherwise; e.g. landscape 1122.5×793.7 with 16×12 cells of 60 gives widthX
        ' 71.25 and heightY 26.85, which takes the Else branch.
        If widthX < heightY Then
            HeadTitle.HorizontalAlignment = HorizontalAlignment.Center
            HeadTitle.Margin = New Thickness(0, heightY / 2, 0, 0)
            HeadTitle.FontFamily = FontF
            HeadTitle.FontSize = 24
            HeadTitle.Width = HeadTitle.FontSize * 12
            HeadTitle.Height = HeadTitle.FontSize * 1.5

            Footnote.FontFamily = FontF
            Footnote.FontSize = 18
            Footnote.Width = Footnote.FontSize * 10
            Footnote.Height = Footnote.FontSize * 1.5
            Footnote.HorizontalAlignment = HorizontalAlignment.Left

            ' A bottom margin of heightY minus the footnote height of 27 puts the footnote's top
            ' heightY above the page bottom.
            Footnote.Margin = New Thickness(widthX, 0, 0, heightY - (Footnote.FontSize * 1.5))
            Footnote.Text = "本页字体：" + _SetLab
            Footnote.VerticalAlignment = VerticalAlignment.Bottom

            FootUrl.HorizontalAlignment = HorizontalAlignment.Right
            FootUrl.VerticalAlignment = VerticalAlignment.Bottom
            FootUrl.FontSize = 12
            FootUrl.Margin = New Thickness(0, 0, widthX, heightY - (Footnote.FontSize * 1.5))
            ' Clears any rotation left from the side-label branch.
            Dim rt As New RotateTransform(0)
            FootUrl.RenderTransform = rt
        Else
            HeadTitle.HorizontalAlignment = HorizontalAlignment.Right
            HeadTitle.FontSize = 30
            ' The right margin centres the 30-point vertical title in the side gap: with widthX
            ' 71.25 it is 71.25/2 - 15 ≈ 20.6.
            HeadTitle.Margin = New Thickness(0, heightY, (widthX / 2) - (HeadTitle.FontSize / 2), 0)
            HeadTitle.FontFamily = FontF
            HeadTitle.Height = HeadTitle.FontSize * 20
            HeadTitle.Width = HeadTitle.FontSize * 1.2

            Footnote.FontFamily = FontF
            Footnote.FontSize = 20
            Footnote.Width = Footnote.FontSize * 1.5
            ' Makes the footnote a narrow 30×240 column in the left gap.
            Footnote.Height = Footnote.FontSize * 12

            Footnote.HorizontalAlignment = HorizontalAlignment.Left

            Footnote.Margin = New Thickness(widthX - Me.FontSize * 2, 0, 0, heightY)
            Footnote.Text = "本页字体" + _SetLab

            FootUrl.Margin = New Thickness(0, 0, widthX - FootUrl.Width - FootUrl.Height, heightY + FootUrl.Width)
            ' FootUrl is turned 90 degrees, and its margin subtracts its own Width and Height from
            ' widthX.
            Dim rt As New RotateTransform(90)
            FootUrl.RenderTransform = rt

        End If
        TagisFinished = True
    End Sub


End Class
