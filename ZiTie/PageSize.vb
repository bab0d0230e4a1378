''' <summary>
''' A paper size given in millimetres, in pixels at dpi: A4 (210 × 297) at 300 dpi is 2480 × 3508.
''' </summary>
Public Class PageSize
    Public ReadOnly Property pWidth As Integer
    Public ReadOnly Property pHeight As Integer

    Sub New(ByVal width As Double, ByVal height As Double, ByVal dpi As Integer)
        pWidth = CInt(width / 25.4 * dpi)
        pHeight = CInt(height / 25.4 * dpi)
    End Sub
End Class
