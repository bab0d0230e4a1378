' Holds border settings for a grid as two Thickness values and two Visibility values, each behind
' a plain property with no checks or change notification. The parameterless constructor keeps the
' defaults of thickness 1 on every side and Visible.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Printing
Imports System.Xml.Serialization
Imports System.Windows.Media.Animation
Public Class GridBorder

    Private _waixian As New Thickness(1, 1, 1, 1)
    Private _neixian As New Thickness(1, 1, 1, 1)
    Private _Mige As Visibility = Visibility.Visible
    Private _Tiange As Visibility = Visibility.Visible


    Property Waixian As Thickness
        Get
            Return _waixian
        End Get
        Set(value As Thickness)
            _waixian = value
        End Set
    End Property

    Property Neixin As Thickness
        Get
            Return _neixian
        End Get
        Set(value As Thickness)
            _neixian = value
        End Set
    End Property

    Property Mige As Visibility
        Get
            Return _Mige
        End Get
        Set(value As Visibility)
            _Mige = value
        End Set
    End Property

    Property Tiange As Visibility
        Get
            Return _Tiange
        End Get
        Set(value As Visibility)
            _Tiange = value
        End Set
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Arguments map in order: w to Waixian, n to Neixin, m to Mige and t to Tiange.
    ''' </summary>
    Public Sub New(w As Thickness, n As Thickness, m As Visibility, t As Visibility)
        _waixian = w
        _neixian = n
        _Mige = m
        _Tiange = t
    End Sub
End Class
