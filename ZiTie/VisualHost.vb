Imports System.Windows
Imports System.Windows.Media

''' <summary>
''' Shows a HostVisual, whose content another thread renders, as an element.
''' </summary>
Public Class VisualHost
    Inherits FrameworkElement

    Private ReadOnly Hosted As HostVisual

    Sub New(ByVal visual As HostVisual)
        Hosted = visual
        AddVisualChild(visual)
    End Sub

    Protected Overrides ReadOnly Property VisualChildrenCount As Integer
        Get
            Return 1
        End Get
    End Property

    Protected Overrides Function GetVisualChild(index As Integer) As Visual
        Return Hosted
    End Function
End Class
