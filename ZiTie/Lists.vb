''' <summary>
''' A paper orientation: 0 纵向, 1 横向.
''' </summary>
Public Class P_Fx
    Public Property Id As Integer
    Public Property Name As String
End Class

''' <summary>
''' A script with its font file FFP, font size, glyph offset and cell size.
''' </summary>
Public Class S_Ziti
    Public Property Id As Integer
    Public Property Name As String
    Public Property FFP As String
    Public Property Fsize As Double
    Public Property FPoint As PointF
    Public Property CSize As SizeF
End Class

''' <summary>
''' An element that ScrollBox shows, under the name Id it is registered with.
''' </summary>
Public Class CtrlLi
    Public Property Obj As System.Windows.UIElement
    Public Property Id As String
End Class

''' <summary>
''' The small and the large picture of a page.
''' </summary>
Public Class BitMapLi
    Public Property SmallPage As Bitmap
    Public Property BigPage As Bitmap

    Sub New(ByVal s As Bitmap, ByVal l As Bitmap)
        SmallPage = s
        BigPage = l
    End Sub
End Class

''' <summary>
''' An entry of the page list: ID 0 for all pages, else the page number, and the text shown.
''' </summary>
Public Class PageNum
    Public Property ID As Integer
    Public Property Info As String
End Class
