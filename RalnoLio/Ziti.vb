' Settings record for one font: an Id, a Name, two integer codes Tool and Shuti, a font file Path,
' a Size and a System.Drawing.Point, each behind a plain property. The parameterless constructor
' keeps the defaults of size 30, point (0, 0) and a font file in the program's Fonts folder. The
' full constructor overwrites every field.
Imports System.Drawing

Public Class Ziti
    '字体
    Private _id As Integer = 0
    Private _Name As String = "硬楷"
    Private _Tool As Integer = 0
    Private _Shuti As Integer = 0
    ''' <summary>
    ''' The default Path is the Fonts folder beside the program.
    ''' </summary>
    Private _Path As String = AppDomain.CurrentDomain.BaseDirectory & "Fonts\硬楷.TTF"
    Private _Size As Double = 30
    Private _Point As System.Drawing.Point = New System.Drawing.Point(0, 0)

    Property Id As Integer
        Get
            Return _id
        End Get
        Set(value As Integer)
            _id = value
        End Set
    End Property
    Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Property Tool As Integer
        Get
            Return _Tool
        End Get
        Set(value As Integer)
            _Tool = value
        End Set
    End Property

    Property Shuti As Integer
        Get
            Return _Shuti
        End Get
        Set(value As Integer)
            _Shuti = value
        End Set
    End Property

    Property Path As String
        Get
            Return _Path
        End Get
        Set(value As String)
            _Path = value
        End Set
    End Property

    Property Size As Double
        Get
            Return _Size
        End Get
        Set(value As Double)
            _Size = value
        End Set
    End Property

    ''' <summary>
    ''' Point here resolves to System.Drawing.Point through the Imports, so it is not the WPF Point
    ''' type.
    ''' </summary>
    Property Point As Point
        Get
            Return _Point
        End Get
        Set(value As Point)
            _Point = value
        End Set
    End Property

    Sub New()

    End Sub

    ''' <summary>
    ''' The size arrives as the Integer z and is widened to Double, so a fractional size can only be
    ''' set afterwards through the Size property.
    ''' </summary>
    Sub New(i As Integer, n As String, t As Integer, s As Integer, p As String, z As Integer, O As Point)
        _id = i
        _Name = n
        _Tool = t
        _Shuti = s
        _Path = p
        _Size = z
        _Point = O
    End Sub
End Class
