Imports System.Drawing
Imports System.Runtime.InteropServices
Public Class FileAttributes

    Private Const shgfiSmallicon As Int32 = &H1
    Private Const shgfiLargeicon As Int32 = &H0
    ''' <summary>
    ''' These are bit flags for uFlags; large icon is &amp;H0, so leaving out the small flag yields
    ''' the large icon.
    ''' </summary>
    Private Const shgfiIcon As Int32 = &H100
    Private Const shgfiUsefileattributes As Int32 = &H10
    Private Const shgfiPidl As Int32 = &H8
    Private Const shgfiSysiconindex As Int32 = &H4000

    'SysIconIndex bekommt der SystemImageList den Index auf das Icon
    'Die Klasse SystemImageList speichert dann das Icon und liest es auch aus

    <StructLayout(LayoutKind.Sequential)>
    Private Structure shfileinfo
        ''' <summary>
        ''' Sequential layout keeps the fields in this order so SHGetFileInfo fills the matching
        ''' native fields.
        ''' </summary>
        Public hicon As System.IntPtr   'IntPtr Ist ein Pointer auf eine Speicheradresse
        Public iicon As Integer
        Public dwattributes As Integer

        <MarshalAs(UnmanagedType.LPStr)>
        Public szdisplayname As String

        <MarshalAs(UnmanagedType.LPStr)>
        Public sztypename As String

    End Structure


    Private Declare Function SHGetFileInfo Lib "shell32" Alias "SHGetFileInfo" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef sfi As shfileinfo, ByVal cbsfi As Integer, ByVal uFlags As Integer) As Integer
    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Boolean

    Public Function getIcon(path As String) As Icon

        Dim shinfo = New shfileinfo

        ' Only the icon flag is passed, so hicon receives the large icon; Marshal.SizeOf gives the
        ' struct size.
        SHGetFileInfo(path, 0, shinfo, Marshal.SizeOf(shinfo), shgfiIcon) 'Speicheradresse an SHGetFileInfo übergeben 
        ' The clone owns a copy of the icon, so the handle SHGetFileInfo made can be destroyed.
        getIcon = CType(System.Drawing.Icon.FromHandle(shinfo.hicon).Clone(), Icon)
        DestroyIcon(shinfo.hicon)

    End Function

End Class
