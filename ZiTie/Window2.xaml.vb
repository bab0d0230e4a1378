' Shows a paged, virtualizing list of numbered items drawn in fonts loaded from FontDir. The
' constructor loads ten font families into Flist. The Loaded handler wires ResourcePager to the
' VirtualizingPagerPanel, so page size and item count flow from the panel to the pager and the
' page index flows back. Button handlers fill the item source and switch the layout direction and
' font, while clicking TestText steps the shared index fi through Flist.
Imports CyvoTo
Imports MoluControls
Imports RalnoLio
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Markup
Imports System.Windows.Media

Partial Public Class Window2
    Inherits MoluControls.WindowBase
    '定义预在ItemsControl控件中添加的项数目.
    Private Const ADD_CHILDREN_COUNT As Integer = 5000
    '渲染控件的方向，横向或者纵向
    Private _pagerPanel As VirtualizingPagerPanel

    Private _TxtSize As TextBlock

    ''' <summary>
    ''' Order matters here: fi indexes into this list, and its ten entries make fi cycle through 0
    ''' to 9.
    ''' </summary>
    Dim Flist As New List(Of FontFamily)
    Sub New()

        ' This call is required by the InitializeComponent method.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler Loaded, AddressOf VirtualizingPagerPanelWindowLoaded

        ' Each file contributes only the first family it defines.
        Flist.Add(Media.Fonts.GetFontFamilies(FontDir & "硬楷.TTF")(0))
        Flist.Add(Media.Fonts.GetFontFamilies(FontDir & "硬行楷.TTF")(0))
        Flist.Add(Media.Fonts.GetFontFamilies(FontDir & "硬行.TTF")(0))

        Flist.Add(Media.Fonts.GetFontFamilies(FontDir & "软楷.TTF")(0))
        Flist.Add(Media.Fonts.GetFontFamilies(FontDir & "软行楷.TTF")(0))
        Flist.Add(Media.Fonts.GetFontFamilies(FontDir & "软行.TTF")(0))

        Flist.Add(Media.Fonts.GetFontFamilies(FontDir & "毛楷.TTF")(0))
        Flist.Add(Media.Fonts.GetFontFamilies(FontDir & "毛行楷.TTF")(0))
        Flist.Add(Media.Fonts.GetFontFamilies(FontDir & "毛行.TTF")(0))

        Flist.Add(Media.Fonts.GetFontFamilies(FontDir & "隶书.TTF")(0))

    End Sub

    Private Sub VirtualizingPagerPanelWindowLoaded(sender As Object, e As RoutedEventArgs)
        ' 获取PagerPanel对象的引用.
        If _pagerPanel Is Nothing Then

            ' ApplyTemplate builds the control's visual tree now, so Template.FindName can locate
            ' PART_ItemsPresenter. The panel is then found in the ItemsPanel template, with that
            ' presenter as its templated parent.
            VirtualizingItemsControl.ApplyTemplate()
            Dim itempresenter = DirectCast(VirtualizingItemsControl.Template.FindName("PART_ItemsPresenter", VirtualizingItemsControl), ItemsPresenter)
            _pagerPanel = DirectCast(VirtualizingItemsControl.ItemsPanel.FindName("PART_PagerPanel", itempresenter), VirtualizingPagerPanel)

            '将控件绑定到VirtualizingPagerPanel组件
            Dim sizeBinding As New Binding("PageSize") With {
                .Source = _pagerPanel,
                .Mode = BindingMode.OneWay
            }

            ResourcePager.SetBinding(MoluControls.ResourcePager.PageSizeProperty, sizeBinding)
            Dim totalCountBinding As New Binding("ChildrenCount") With {
                .Source = _pagerPanel,
                .Mode = BindingMode.OneWay
            }

            ResourcePager.SetBinding(MoluControls.ResourcePager.TotalItemsCountProperty, totalCountBinding)
            Dim indexBinding As New Binding("PageIndex") With {
                .Source = ResourcePager,
                .Mode = BindingMode.OneWay
            }

            ' The page index goes the other way: the pager's PageIndex drives which page the panel
            ' shows.
            _pagerPanel.SetBinding(VirtualizingPagerPanel.PageIndexProperty, indexBinding)
        End If
    End Sub

    Private Sub SetNormalItemsControlItemSource(sender As Object, e As RoutedEventArgs)

        ControlAttachProperty.SetWSize(VirtualizingItemsControl, 45)
        ControlAttachProperty.SetHSize(VirtualizingItemsControl, 45)
        VirtualizingItemsControl.FontSize = 20
        Try
            ' fi is shared with TestText_MouseUp and points one past the font TestText shows.
            ' After one click TestText has Flist(0) and this uses Flist(1).
            VirtualizingItemsControl.FontFamily = Flist(fi)

            ' Each call flips Fangxiang, so successive clicks alternate the layout direction,
            ' while ChildWidth is 100 in both branches. If this runs before Loaded has set
            ' _pagerPanel, the exception is caught and shown, and TestBlock still gets Flist(0)
            ' afterwards.
            If _pagerPanel.Fangxiang Then
                _pagerPanel.ChildWidth = 100
                _pagerPanel.Fangxiang = False

            Else
                _pagerPanel.ChildWidth = 100
                _pagerPanel.Fangxiang = True

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        TestBlock.FontFamily = Flist(0)
    End Sub

    '添加一定数目的资源项到数组中.
    Private Sub SetVirtualizingItemsControlItemSource(sender As Object, e As RoutedEventArgs)
        ' Hiding the clicked button keeps the 5000-item list from being built again from it.
        DirectCast(sender, Button).Visibility = Visibility.Collapsed
        Dim list0 = New List(Of String)()
        For i As Integer = 0 To ADD_CHILDREN_COUNT - 1
            ' The items are the strings "0" to "4999".
            list0.Add(CStr(i))
        Next
        VirtualizingItemsControl.ItemsSource = list0
    End Sub

    Private Sub FButton_Click(sender As Object, e As RoutedEventArgs)
        Dim j = New GridToBmp
    End Sub

    ''' <summary>
    ''' Starts at 0, so the first TestText click shows Flist(0). Mod keeps fi within 0 to
    ''' Flist.Count - 1, which also keeps Flist(fi) in range in SetNormalItemsControlItemSource.
    ''' </summary>
    Dim fi As Integer = 0
    Private Sub TestText_MouseUp(sender As Object, e As Input.MouseButtonEventArgs)
        Try
            TestText.Font = Flist(fi)
            ' fi only moves after a successful assignment, and goes back to 0 after the last font.
            fi = (fi + 1) Mod Flist.Count

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub
End Class
