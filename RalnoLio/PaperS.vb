' Groups the settings for one sheet: two SizeF values, an S_Tools entry, a P_Dige style, an XYN
' value and a Boolean, each behind a plain property with no checks. Tool and Dige start as
' Nothing, so readers must test them before use.
Imports System.Drawing
Imports CyvoTo

Public Class PaperS
    Private _WH As SizeF
    Private _Tool As S_Tools
    Private _Num As XYN
    Private _FX As Boolean
    ''' <summary>
    ''' SWH starts at 1 by 1, while WH starts with zero width and height.
    ''' </summary>
    Private _SWH As SizeF = New SizeF(1, 1)
    Private _Dige As P_Dige

    Property WH As SizeF
        Get
            Return _WH
        End Get
        Set(value As SizeF)
            _WH = value
        End Set
    End Property

    Property Tool As S_Tools
        Get
            Return _Tool
        End Get
        Set(value As S_Tools)
            _Tool = value
        End Set
    End Property

    Property Num As XYN
        Get
            Return _Num
        End Get
        Set(value As XYN)
            _Num = value
        End Set
    End Property

    Property FX As Boolean
        Get
            Return _FX
        End Get
        Set(value As Boolean)
            _FX = value
        End Set
    End Property

    Property SWH As SizeF
        Get
            Return _SWH
        End Get
        Set(value As SizeF)
            _SWH = value
        End Set
    End Property

    Property Dige As P_Dige
        Get
            Return _Dige
        End Get
        Set(value As P_Dige)
            _Dige = value
        End Set
    End Property

End Class
