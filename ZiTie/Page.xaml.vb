' Code-behind for one page surface. Its size is read and written through the element's own Width
' and Height. The background image is both stored and painted onto MainBg. The paper size, default
' pen and file identifier are stored values that start as A4, YingBi and an empty string. Setting
' paper does not resize the element, so width and height must be set on their own.
Imports System.Windows.Media

Public Class Page
    Private _Id As String = ""
    ''' <summary>
    ''' 宽度 A4(A4.pWidth)
    ''' </summary>
    ''' <remarks></remarks>
    Private _pWidth As Integer = A4.pWidth
    Public Property pWidth As Integer
        Get
            ' CInt rounds halves to even, so 594.5 reads as 594 and 595.5 as 596. Width must
            ' already be set, because the WPF default of NaN cannot convert.
            Return CInt(Me.Width)
        End Get
        Set(ByVal val As Integer)
            Me.Width = val
        End Set
    End Property
    ''' <summary>
    ''' 高度 A4(A4.pHeight)
    ''' </summary>
    ''' <remarks></remarks>
    Private _pHeight As Integer = A4.pHeight
    ''' <summary>
    ''' Same rule as pWidth, backed by Height.
    ''' </summary>
    Public Property pHeight As Integer
        Get
            Return CInt(Me.Height)
        End Get
        Set(ByVal val As Integer)
            Me.Height = val
        End Set
    End Property
    ''' <summary>
    ''' 规格
    ''' </summary>
    ''' <remarks></remarks>
    Private _paper As PageSize = A4
    Public Property paper As PageSize
        Get
            Return _paper
        End Get
        Set(ByVal val As PageSize)
            _paper = val
        End Set
    End Property
    ''' <summary>
    ''' 文档的默认硬笔
    ''' </summary>
    ''' <remarks></remarks>
    Private _Bi As Gongju = YingBi
    Public Property Bi As Gongju
        Get
            Return _Bi
        End Get
        Set(ByVal val As Gongju)
            _Bi = val
        End Set
    End Property

    '''<summay>本页背景
    Private _Bg As ImageSource
    Public Property Bg As ImageSource
        Get
            Return _Bg
        End Get
        Set(ByVal value As ImageSource)
            ' The getter returns this stored source, not the brush. Each set builds a new
            ' ImageBrush for MainBg.
            _Bg = value
            MainBg.Background = New ImageBrush(value)
        End Set
    End Property
    ''' <summary>
    ''' 文件ID
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Id As String
        Get
            Return _Id
        End Get
        Set(ByVal val As String)
            _Id = val
        End Set
    End Property
End Class
