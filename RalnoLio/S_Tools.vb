' Settings record with an Id starting at 0, a Name defaulting to "硬笔" and a SizeF that starts at
' zero by zero; PaperS holds one in its Tool property.
Imports System.Drawing

Public Class S_Tools
    Private _Id As Integer = 0
    Private _Name As String = "硬笔"
    Private _SWH As SizeF

    Property Id As Integer
        Get
            Return _Id
        End Get
        Set(value As Integer)
            _Id = value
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

    Property SWH As SizeF
        Get
            Return _SWH
        End Get
        Set(value As SizeF)
            _SWH = value
        End Set
    End Property
End Class
