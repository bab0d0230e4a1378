' Renders a WPF Grid at a chosen DPI and delivers it as a PNG file, an in-memory BitmapImage or a
' System.Drawing.Bitmap. Every method sizes its RenderTargetBitmap the same way: the Grid's
' ActualWidth and ActualHeight are scaled by dpi over the system DPI that getLogPixels reads. A
' Grid not yet laid out has an ActualWidth and ActualHeight of zero.
Imports System.Windows
Imports System.Windows.Media.Imaging
Imports System.Windows.Shapes
Imports System.IO
Imports System.Windows.Media
Imports System.Drawing
Imports System.Windows.Controls
Imports System.Printing
Imports System.Xml.Serialization
Imports System.Windows.Media.Animation
Public Class GridToBmp

    ''' <summary>
    ''' 将Grid范围内的数据放到图片中，由path保存为png文件。
    ''' </summary>
    ''' <param name="path"></param>
    ''' <param name="visual"></param>
    ''' <param name="dpi"></param>
    Public Sub RenderVisualToBitmap(path As String, visual As Controls.Grid, dpi As Integer)
        Using m_FileStream As New FileStream(path, FileMode.Create)
            ' Worked size: a Grid 200 units wide, dpi 300 and a system value of 96 give 200*300/96
            ' = 625 pixels, while a system value of 120 gives 500.
            Dim bmp As New RenderTargetBitmap(Math.Round(visual.ActualWidth * dpi / getLogPixels), Math.Round(visual.ActualHeight * dpi / getLogPixels), dpi, dpi, PixelFormats.Pbgra32)
            bmp.Render(visual)
            Dim v As New PngBitmapEncoder
            v.Frames.Add(BitmapFrame.Create(bmp))
            v.Save(m_FileStream)
        End Using
    End Sub

    ''' <summary>
    ''' 将Grid范围内的数据放到图片中，由path保存为png文件。
    ''' </summary>
    ''' <param name="path"></param>
    ''' <param name="visual"></param>
    ''' <param name="dpi"></param>
    Public Function VisualToBitmap(path As String, visual As Controls.Grid, dpi As Integer) As Boolean
        ' Produces the same file as RenderVisualToBitmap. It returns True whenever it completes,
        ' and failures arrive as exceptions instead.
        Using m_FileStream As New FileStream(path, FileMode.Create)
            Dim bmp As New RenderTargetBitmap(Math.Round(visual.ActualWidth * dpi / getLogPixels), Math.Round(visual.ActualHeight * dpi / getLogPixels), dpi, dpi, PixelFormats.Pbgra32)
            bmp.Render(visual)
            Dim v As BitmapEncoder
            v = New PngBitmapEncoder
            v.Frames.Add(BitmapFrame.Create(bmp))
            v.Save(m_FileStream)
        End Using
        Return True
    End Function

    ''' <summary>
    ''' No return type is declared, so callers receive Object and must cast it to BitmapImage.
    ''' </summary>
    Public Function RenderVisualToMem(visual As Controls.Grid, dpi As Integer)
        '内存文件
        Dim bitimage As New BitmapImage
        ' Any failure is swallowed and Nothing is returned.
        Try
            Dim bmp As New RenderTargetBitmap(Math.Round(visual.ActualWidth * dpi / getLogPixels), Math.Round(visual.ActualHeight * dpi / getLogPixels), dpi, dpi, PixelFormats.Pbgra32)
            '将呈现对象转换为图片
            bmp.Render(visual)
            Dim v As BitmapEncoder
            v = New PngBitmapEncoder
            v.Frames.Add(BitmapFrame.Create(bmp))
            Using stream_m As Stream = New MemoryStream
                v.Save(stream_m)
                ' Save leaves the stream at its end, and BitmapImage reads from the current
                ' position, so the stream must be rewound first.
                stream_m.Position = 0

                bitimage.BeginInit()
                ' With OnLoad, EndInit decodes the whole stream at once, which lets the
                ' MemoryStream be disposed when the Using ends while the image stays usable.
                bitimage.CacheOption = BitmapCacheOption.OnLoad
                bitimage.StreamSource = stream_m
                bitimage.EndInit()
            End Using
        Catch ex As Exception
            bitimage = Nothing
        End Try
        Return bitimage
    End Function

    ''' <summary>
    ''' Renders the Grid as the other methods do, but encodes it as BMP so that GDI+ can decode it
    ''' into a Bitmap.
    ''' </summary>
    Public Function BitmapImage2Bitmap(visual As Controls.Grid, dpi As Integer) As System.Drawing.Bitmap
        Dim renderTarget = New RenderTargetBitmap(Math.Round(visual.ActualWidth * dpi / getLogPixels), Math.Round(visual.ActualHeight * dpi / getLogPixels), dpi, dpi, PixelFormats.Pbgra32)
        renderTarget.Render(visual)
        ' Save to encoder (Bitmap Byte Format)
        Dim bitmapCodec = New BmpBitmapEncoder()
        bitmapCodec.Frames.Add(BitmapFrame.Create(renderTarget))

        ' Save to memory (BitmapImage Byte Format)
        Using memory As New IO.MemoryStream()
            bitmapCodec.Save(memory)
            Using bmp = New System.Drawing.Bitmap(memory)
                ' A GDI+ Bitmap read from a stream needs that stream open for its lifetime, so a
                ' copy is returned and both the first Bitmap and the MemoryStream can be disposed.
                Return New System.Drawing.Bitmap(bmp)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Uses LogPixels under Control Panel\Desktop, or AppliedDPI under its WindowMetrics subkey.
    ''' Keeps 96 when neither value is found, and falls back to 96 when any read or parse throws.
    ''' </summary>
    Private Shared Function getLogPixels() As Single
        Dim value As Single = 96

        Try
            Dim currentUser As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser

            Dim desktopKey As Microsoft.Win32.RegistryKey = currentUser.OpenSubKey("Control Panel\Desktop")

            If desktopKey IsNot Nothing Then
                Dim logPixels As Object = desktopKey.GetValue("LogPixels")

                If logPixels IsNot Nothing Then
                    value = Single.Parse(logPixels.ToString())
                End If

                desktopKey.Close()
            Else

                ' Reached only when the Desktop key cannot be opened; if that key exists but lacks
                ' LogPixels, this fallback is skipped and the value stays 96.
                desktopKey = currentUser.OpenSubKey("Control Panel\Desktop\WindowMetrics")

                If desktopKey IsNot Nothing Then
                    Dim appliedDpi As Object = desktopKey.GetValue("AppliedDPI")

                    If appliedDpi IsNot Nothing Then
                        value = Single.Parse(appliedDpi.ToString())
                    End If

                    desktopKey.Close()
                End If

            End If

        Catch e As Exception
            value = 96
        End Try

        Return value
    End Function

End Class
