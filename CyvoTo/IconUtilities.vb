Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Windows.Interop
Imports System.Windows.Media
Imports System.Windows
Imports System.Windows.Media.Imaging
Imports System.ComponentModel

Public NotInheritable Class IconUtilities

    Private Sub New()
        ' Private Constructor for NotInheritable class 
    End Sub

    ''' <summary>
    ''' Goes through an intermediate Bitmap because CreateBitmapSourceFromHBitmap needs a GDI bitmap
    ''' handle, which Icon does not expose directly.
    ''' </summary>
    Public Shared Function ToImageSource(ByVal icon As Icon) As ImageSource

        'ImageSource ist ein abstrakte Klasse
        'ImageSource erzeugt ein BitmapSource-Objekt, das wir zurückgeben

        'BitmapSource ist dann eine Bitmappe die auf dem Handle basiert

        'Für diese Klasse benötigen wir den Handle der Methode CreateBitmapSourceFromHBitmap

        Dim handle As IntPtr

        'Das Handle vom Icon holen wir uns über die Methode GetHbitmap 

        Using bmp = icon.ToBitmap
            handle = bmp.GetHbitmap()
        End Using

        'Der Handle wird innerhalb von CreateBitmapSourceFromHBitmap in das BitmapSourceobjekt umgewandelt 

        Dim ImageS As ImageSource

        ' No palette, the whole bitmap, and its original size.
        ImageS = System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(handle,
                                                       IntPtr.Zero, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions())

        'Freigabe des Handles
        If Not DeleteObject(handle) Then

            ' Without arguments, Win32Exception takes the error code DeleteObject left, kept
            ' because of SetLastError:=True.
            Throw New Win32Exception()
        End If

        Return ImageS

    End Function

    <DllImport("gdi32.dll", SetLastError:=True)>
    Private Shared Function DeleteObject(hObject As IntPtr) As Boolean
    End Function

End Class
