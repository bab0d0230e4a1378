' Holds a line width KxLine, starting at 0, and a Foreground brush starting as opaque black. Each
' instance creates its own brush, so changing one instance's brush leaves the others unchanged.
Imports System.Windows.Media

Public Class StrKongxin
    Private _KxLine As Double = 0
    Private _Foreground As New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 0, 0, 0))

    Property KxLine As Double
        Get
            Return _KxLine
        End Get
        Set(value As Double)
            _KxLine = value
        End Set
    End Property

    Property Foreground As SolidColorBrush
        Get
            Return _Foreground
        End Get
        Set(value As SolidColorBrush)
            _Foreground = value
        End Set
    End Property
End Class
