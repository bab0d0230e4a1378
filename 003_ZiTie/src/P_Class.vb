Imports System.Windows.Controls
Imports System.Windows.Media.Imaging

Public Class P_Class

End Class
Public Class ImgTab
    Inherits Control

    Public Property NewId As String
    Public Property Imgdata As BitmapImage
End Class

''' <summary>
''' BitmapImage that carries a string ID alongside the image data.
''' </summary>
Public Class ImageData
    Inherits BitmapImage

    Public Property ID As String
End Class
