' Code-behind for an image item whose displayed picture is a WPF ImageSource read from and written
' to the ShowPage element, while the file identifier and the small and large System.Drawing
' bitmaps are plain stored values. Nothing here converts the bitmaps into the shown source. DelImg
' and ReImg are declared for a host to handle.
Imports System.Drawing
Imports System.Windows.Media
Imports CyvoTo

Public Class ImgLi
    Public Event DelImg(act As String, id As String, con As String)
    Public Event ReImg(img As ImageSource)
    ''' <summary>
    ''' 文件ID
    ''' </summary>
    ''' <remarks></remarks>
    Private _Id As String = ""
    Public Property Id As String
        Get
            Return _Id
        End Get
        Set(ByVal val As String)
            _Id = val
        End Set
    End Property
    '''<summay>显示的图片
    Public Property MainSource As ImageSource
        Get
            ' There is no backing field, so the getter reports whatever ShowPage currently shows,
            ' including changes made to ShowPage directly.
            Return ShowPage.Source
        End Get
        Set(ByVal value As ImageSource)
            ShowPage.Source = value
        End Set
    End Property
    ''' <summary>
    ''' 文件小图数据
    ''' </summary>
    ''' <remarks></remarks>
    Private _Smallpage As Bitmap
    Public Property SmallPage As Bitmap
        Get
            Return _Smallpage
        End Get
        Set(ByVal val As Bitmap)
            _Smallpage = val
        End Set
    End Property
    ''' <summary>
    ''' 文件大图数据
    ''' </summary>
    ''' <remarks></remarks>
    Private _Bigpage As Bitmap
    Public Property BigPage As Bitmap
        Get
            Return _Bigpage
        End Get
        Set(ByVal val As Bitmap)
            _Bigpage = val
        End Set
    End Property

End Class
