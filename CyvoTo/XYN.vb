''' <summary>
''' A named pair of counts along X and Y.
''' </summary>
Public Class XYN
    Private _Name As String
    ''' <summary>
    ''' Both counts start at 1, so the parameterless constructor gives a 1 by 1 size with no name.
    ''' </summary>
    Private Xn As Integer = 1
    Private Yn As Integer = 1

    Public Sub New()

    End Sub
    Public Sub New(ByVal x As Integer, ByVal y As Integer)

        Xn = x
        Yn = y
    End Sub
    Public Sub New(ByVal n As String, ByVal x As Integer, ByVal y As Integer)

        Name = n
        ' Values are stored as given, with no range check.
        Xn = x
        Yn = y
    End Sub
    Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Public Property Xnum() As Integer
        Get
            Return Xn
        End Get
        Set(ByVal value As Integer)
            Xn = value
        End Set
    End Property
    Public Property Ynum() As Integer
        Get
            Return Yn
        End Get
        Set(ByVal value As Integer)
            Yn = value
        End Set
    End Property
End Class
