' Declares the shared page, tool, font and grid definitions that GetPage and the rest of the
' program choose from. The Id values of the P_Fx, S_Tools and P_Dige instances match the integer
' codes GetPage accepts, and the S_Tools SWH sizes become the grid cell sizes. Field initialisers
' in this file run in textual order, so FontDir is set before yingK uses it.
Imports RalnoLio
Imports CyvoTo
Imports System.Drawing
Imports System.Windows
Imports System.Windows.Ink
Imports System.Security.Cryptography
Imports System.Printing
Partial Module Common

#Region "全局变量"
    ''' <summary>
    ''' A4H and A3H repeat A4 and A3 with the first two arguments swapped.
    ''' </summary>
    Public A4 As New PageSize(210, 297, 300)
    Public A4H As New PageSize(297, 210, 300)
    Public A3 As New PageSize(297, 420, 300)
    Public A3H As New PageSize(420, 297, 300)

    '工具变量
    Public YingBi As New Gongju(150, 190)
    Public RuanBi As New Gongju(200, 290)
    Public Maobi As New Gongju(650, 750)
    Public YKFonts As New System.Drawing.Text.PrivateFontCollection '楷体自定义字体
    Public YXFonts As New System.Drawing.Text.PrivateFontCollection
    Public YXKFonts As New System.Drawing.Text.PrivateFontCollection
    Public RKFonts As New System.Drawing.Text.PrivateFontCollection '楷体自定义字体
    Public RXFonts As New System.Drawing.Text.PrivateFontCollection
    Public RXKFonts As New System.Drawing.Text.PrivateFontCollection
    Public MKFonts As New System.Drawing.Text.PrivateFontCollection '楷体自定义字体
    Public MXFonts As New System.Drawing.Text.PrivateFontCollection
    Public MXKFonts As New System.Drawing.Text.PrivateFontCollection
    Public XkFonts As New System.Drawing.Text.PrivateFontCollection
    Public LsFonts As New System.Drawing.Text.PrivateFontCollection

    Public ObjArr As New List(Of CtrlLi)
    Public ImgList As New List(Of BitMapLi) '特殊底纹
    Public BtmLi As New List(Of System.Drawing.Bitmap)
    Public MaxPageNum As Integer = 0
    Public dashArray As Single() = New Single() {10, 8}
    Public TxtPoint As New System.Windows.Point(0, 0) '当前点击位置
    Public IniPath As String = System.AppDomain.CurrentDomain.BaseDirectory & "\Setting.ini" '配置文件路径
    ''' <summary>
    ''' Ends with a separator so file names can be appended directly, as yingK does with 硬楷.TTF.
    ''' </summary>
    Public FontDir As String = AppDomain.CurrentDomain.BaseDirectory & "Fonts\" '字体文件夹
    Public PageLoadOk As Boolean = False
    ''' <summary>
    ''' Converts millimetres to 1/96-inch units: 210 / 25.4 × 96 ≈ 793.7 and 297 / 25.4 × 96 ≈
    ''' 1122.5. GetPage builds every page size from these two values.
    ''' </summary>
    Public ISOA4 As New PageMediaSize(PageMediaSizeName.ISOA4, 210 / 25.4 * 96, 297 / 25.4 * 96)
    Public A4Paper As New Paper With {.Name = "A4"}
    Public A3Paper As New Paper With {.Name = "A3"}


    ''' <summary>
    ''' Id 1 and Id 0 match the F codes GetPage uses for wider-than-tall and taller-than-wide pages.
    ''' </summary>
    Public PaperH As New P_Fx With {.Id = 1, .Name = "横向"}
    Public PaperS As New P_Fx With {.Id = 0, .Name = "纵向"}

    ''' <summary>
    ''' GetPage uses SWH.Width as the side of a square cell. For line grids it pairs Width with
    ''' Height, giving 60 × 55 or 55 × 60 for YinB.
    ''' </summary>
    Public YinB As New S_Tools With {.Id = 0, .Name = "硬笔", .SWH = New SizeF(60, 55)}
    Public Runb As New S_Tools With {.Id = 1, .Name = "软笔", .SWH = New SizeF(90, 70)}
    Public Maob As New S_Tools With {.Id = 2, .Name = "毛笔", .SWH = New SizeF(240, 240)}


    ''' <summary>
    ''' In every grid here, Nei is 1 on exactly the sides where Wai is 0. Tian, MiGE and Fang differ
    ''' only in visibility: Tian shows the Tian lines, MiGE shows both sets, and Fang shows neither.
    ''' </summary>
    Public Tian As New P_Dige With {
            .Id = 0, .Name = "田字格", .Wai = New System.Windows.Thickness(0, 0, 1, 1),
            .Nei = New System.Windows.Thickness(1, 1, 0, 0), .Mi = Visibility.Hidden, .Tian = Visibility.Visible}
    Public MiGE As New P_Dige With {
            .Id = 1, .Name = "米字格", .Wai = New System.Windows.Thickness(0, 0, 1, 1),
            .Nei = New System.Windows.Thickness(1, 1, 0, 0), .Mi = Visibility.Visible, .Tian = Visibility.Visible}
    Public Fang As New P_Dige With {
            .Id = 2, .Name = "方格", .Wai = New System.Windows.Thickness(0, 0, 1, 1),
            .Nei = New System.Windows.Thickness(1, 1, 0, 0), .Mi = Visibility.Hidden, .Tian = Visibility.Hidden}

    ''' <summary>
    ''' g = 3 selects Xian, and GetPage replaces it with HXian when x = 0 or SXian when x = 1; these
    ''' keep the same border rule with a different side left open.
    ''' </summary>
    Public Xian As New P_Dige With {.Id = 3, .Name = "线格", .Wai = New System.Windows.Thickness(1, 1, 1, 0),
                                .Nei = New System.Windows.Thickness(0, 0, 0, 1),
       .Mi = Visibility.Hidden, .Tian = Visibility.Hidden
                                    }
    Public HXian As New P_Dige With {.Id = 4, .Name = "线格", .Wai = New System.Windows.Thickness(1, 0, 1, 1),
                                .Nei = New System.Windows.Thickness(0, 1, 0, 0),
       .Mi = Visibility.Hidden, .Tian = Visibility.Hidden
                                    }
    Public SXian As New P_Dige With {.Id = 5, .Name = "线格", .Wai = New System.Windows.Thickness(0, 1, 1, 1),
                                .Nei = New System.Windows.Thickness(1, 0, 0, 0),
       .Mi = Visibility.Hidden, .Tian = Visibility.Hidden
                                    }

    ''' <summary>
    ''' FFP is built from FontDir at initialisation, which works because FontDir is declared earlier
    ''' in this file.
    ''' </summary>
    Public yingK As New S_Ziti With {.Id = 0, .Name = "楷书",
                                        .FFP = FontDir & "硬楷.TTF",
                                        .Fsize = 58, .FPoint = New PointF(0, 0), .CSize = New SizeF(50, 50)}
#End Region


End Module
