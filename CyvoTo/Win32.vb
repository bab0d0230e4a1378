Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Forms
Imports System.Windows.Controls

Public Class Win32

    ''' <summary>
    ''' Private so the class only groups the native declarations.
    ''' </summary>
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Two 32-bit fields in this order, matching the native POINT layout.
    ''' </summary>
    Public Structure POINT
        Public X As Integer
        Public Y As Integer

        Public Sub New(ByVal x As Integer, ByVal y As Integer)
            Me.X = x
            Me.Y = y
        End Sub

        Public Sub New(ByVal pt As POINT)
            Me.X = pt.X
            Me.Y = pt.Y
        End Sub
    End Structure


    ''' <summary>
    ''' lpPoint is converted in place from client to screen coordinates.
    ''' </summary>
    <DllImport("user32.dll")> _
    Friend Shared Function ClientToScreen(ByVal hWnd As IntPtr, ByRef lpPoint As POINT) As Boolean
    End Function
    <DllImport("user32.dll")> _
    Friend Shared Function MoveWindow(ByVal hWnd As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Boolean) As Boolean
    End Function
End Class
