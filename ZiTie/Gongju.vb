''' <summary>
''' A writing tool: the font size Fsize and the cell GSize, square, in pixels.
''' </summary>
Public Class Gongju
    Public ReadOnly Property Fsize As System.Drawing.Size
    Public ReadOnly Property GSize As System.Drawing.Size

    Sub New(ByVal font As Integer, ByVal cell As Integer)
        Fsize = New System.Drawing.Size(font, font)
        GSize = New System.Drawing.Size(cell, cell)
    End Sub
End Class
