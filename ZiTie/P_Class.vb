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
''' Carries a string ID alongside the image data. BitmapImage is sealed, so the image is held, not
''' derived from.
''' </summary>
Public Class ImageData
    Public Property Image As BitmapImage

    Public Property ID As String
End Class
