Imports System.Console
Imports System.Drawing.Imaging
Imports System.Windows.Markup
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' Image that also carries the small and large bitmaps for one page.
''' </summary>
Public Class ImgLi
    Inherits Image
    Implements IComponentConnector

    Public SmallPage As System.Drawing.Bitmap
    Public BigPage As System.Drawing.Bitmap
    Public MainSource As DrawingImage
End Class
