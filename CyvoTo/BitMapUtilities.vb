' Converts a GDI+ Bitmap into a WPF ImageSource by creating a GDI bitmap handle, building a
' BitmapSource from it, and then releasing the handle through DeleteObject.
Imports System.Drawing
Imports System.Windows
Imports System.Windows.Interop
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Public NotInheritable Class BitMapUtilities

    Private Sub New()
        ' Private Constructor for NotInheritable class 
    End Sub

    Public Shared Function ToImageSource(ByVal Bit As Bitmap) As ImageSource

        'ImageSource ist ein abstrakte Klasse
        'ImageSource erzeugt ein BitmapSource-Objekt, das wir zurückgeben

        Dim handle As IntPtr = Bit.GetHbitmap()

        Dim ImageS As ImageSource

        ' CreateBitmapSourceFromHBitmap copies the pixels, so the handle can be deleted right
        ' afterwards; Int32Rect.Empty takes the whole bitmap.
        ImageS = System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(handle,
                                                       IntPtr.Zero, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions())

        'Freigabe des Handles
        If Not DeleteObject(handle) Then

            ' The parameterless Win32Exception picks up the last error code, which SetLastError on
            ' the DllImport preserves.
            Throw New Win32Exception()
        End If

        Return ImageS

    End Function

    <DllImport("gdi32.dll", SetLastError:=True)>
    Private Shared Function DeleteObject(hObject As IntPtr) As Boolean
    End Function

End Class
