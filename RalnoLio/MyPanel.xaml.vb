' Hosts a paged grid of strings inside a bordered page with a title, a footnote and a footer
' label, and exports that page as an image. Most properties forward straight to the items control
' or to attached properties of ControlAttachProperty. Cell size, direction and page index are also
' cached in fields, because the pager panel exists only after the control's template has been
' applied. The Loaded handler finds the pager panel, copies the cached values into it, lays out
' the labels through SetTag and then raises ReAction with "LoadOk". Set sWidth and sHeight before
' XyNum, since XyNum sizes the grid from them and SetTag reads the same values to place the labels
' in the leftover margins.
Imports System.Drawing
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports CyvoTo

''' <summary>
''' MyPanel.xaml 的交互逻辑
''' </summary>
Public Class MyPanel
  ''' <summary>
  ''' Stays Nothing until the Loaded handler finds it in the items panel template; setters that
  ''' reach it either check for Nothing or swallow the exception, and the Loaded handler copies the
  ''' cached fields in.
  ''' </summary>
  Private _pagerPanel As VirtualizingPagerPanel
  Private TagisFinished As Boolean = True

  ''' <summary>
  ''' Raised on each Loaded event with "LoadOk", whether or not the pager panel was found.
  ''' </summary>
  Public Event ReAction(ByVal str As String)
  Dim _PWidth As Double = 100

    ''' <summary>
    ''' Reads ZiteBorder.Width, which WPF leaves as NaN until it is set; every comparison with NaN
    ''' is false, so SetTag then takes its second branch.
    ''' </summary>
    Public Property PWidth As Double
        Get
            Return ZiteBorder.Width
        End Get
        Set(value As Double)
            ZiteBorder.Width = value
        End Set
    End Property



    Public Property PHeight As Double
      Get
          Return ZiteBorder.Height
      End Get
      Set(value As Double)
          ZiteBorder.Height = value
      End Set
    End Property

    Dim _dataSource As List(Of String)
    ''' <summary>
    ''' The getter returns the control's ItemsSource, while pCount counts the separate _dataSource
    ''' field; this setter assigns both, so setting ItemsSource elsewhere lets them differ.
    ''' </summary>
    Public Property DataSource As List(Of String)
        Get
            Return VirtualizingItemsControl.ItemsSource
        End Get
        Set(value As List(Of String))
            _dataSource = value
            VirtualizingItemsControl.ItemsSource = value
        End Set
    End Property

    Public Property NowFontFamily As Global.System.Windows.Media.FontFamily
        Get
            Return Me.VirtualizingItemsControl.FontFamily
        End Get
        Set(value As Global.System.Windows.Media.FontFamily)
            Me.VirtualizingItemsControl.FontFamily = value
        End Set
    End Property

    Public Property MyFontSize As Double
        Get
            Return Me.VirtualizingItemsControl.FontSize
        End Get
        Set(value As Double)
            Me.VirtualizingItemsControl.FontSize = value
        End Set
    End Property

    Public Property Weiyi As Thickness
        Get
            Return ControlAttachProperty.GetWeiyi(VirtualizingItemsControl)
        End Get
        Set(value As Thickness)
            ControlAttachProperty.SetWeiyi(VirtualizingItemsControl, value)
        End Set
    End Property

    ''' <summary>
    ''' The getter reads back the stroke the setter chose, so it is True until False is set.
    ''' </summary>
    Public Property Kongxin As Boolean
        Get
            Return ControlAttachProperty.GetKongxin(VirtualizingItemsControl) = 0
        End Get
        Set(value As Boolean)
            ' True gives black text with a Kongxin value of 0, and False gives white text with a
            ' value of 0.3.
            If value Then
                VirtualizingItemsControl.Foreground = New SolidColorBrush(Windows.Media.Color.FromArgb(255, 0, 0, 0))
                ControlAttachProperty.SetKongxin(VirtualizingItemsControl, 0)
            Else
                VirtualizingItemsControl.Foreground = New SolidColorBrush(Windows.Media.Color.FromArgb(255, 255, 255, 255))
                ControlAttachProperty.SetKongxin(VirtualizingItemsControl, 0.3)
            End If
        End Set
    End Property
    Dim _Swh As SizeF = New System.Drawing.SizeF(0, 0)
    ''' <summary>
    ''' SizeF is a structure, so the getter hands out a copy. Assigning Swh updates only the cache;
    ''' only the Loaded handler copies it into the pager panel, while sWidth and sHeight also push
    ''' their part directly.
    ''' </summary>
    Public Property Swh As SizeF
        Get
            Return _Swh
        End Get
        Set(value As SizeF)
            _Swh = value
        End Set
    End Property

    Public Property sWidth As Double
        Get
            Return _Swh.Width
        End Get
        Set(value As Double)
            _Swh.Width = value

            ' Before Loaded, _pagerPanel is Nothing, so this throws and the empty Catch drops it;
            ' the Loaded handler later delivers the width from _Swh.
            Try
                _pagerPanel.ChildWidth = value
            Catch ex As Exception

            End Try
        End Set
    End Property

    Public Property sHeight As Double
        Get
            Return _Swh.Height
        End Get
        Set(value As Double)
            _Swh.Height = value
            ' Same as sWidth: cached now, and copied to the panel on load if this fails.
            Try
                _pagerPanel.ChildHeight = value
            Catch ex As Exception

            End Try
        End Set
    End Property

    Public Property WWidth As Double
        Get
            Return ControlAttachProperty.GetWSize(VirtualizingItemsControl)
        End Get
        Set(value As Double)
            ControlAttachProperty.SetWSize(VirtualizingItemsControl, value)
            ' Keeps the center at half the size, e.g. 80 gives a CenterX of 40.
            ControlAttachProperty.SetCenterX(VirtualizingItemsControl, value / 2)
        End Set
    End Property

    Public Property HHeight As Double
        Get
            Return ControlAttachProperty.GetHSize(VirtualizingItemsControl)
        End Get
        Set(value As Double)
            ControlAttachProperty.SetHSize(VirtualizingItemsControl, value)
            ControlAttachProperty.SetCenterY(VirtualizingItemsControl, value / 2)
        End Set
    End Property

    Dim _Fangxiang As Boolean
    Public Property Fangxiang As Boolean
        Get
            Return _Fangxiang
        End Get
        Set(value As Boolean)
            _Fangxiang = value
            ' Cached for the Loaded handler and for case 3 of Dige, which reads it.
            Try
                _pagerPanel.Fangxiang = value
            Catch ex As Exception

            End Try

        End Set
    End Property
    Dim _XyNum As XYN = New XYN(5, 5)
    Public Property XyNum As XYN
        Get
            Return _XyNum
        End Get
        Set(value As XYN)
            _XyNum = value
            ' Uses the current sWidth and sHeight. For example, 5 by 5 cells of 100 give a 500 by
            ' 500 grid, and the SizeChanged handler then makes WaiK 520 by 520. Changing sWidth
            ' afterwards does not resize the grid.
            VirtualizingItemsControl.Width = value.Xnum * sWidth
            VirtualizingItemsControl.Height = value.Ynum * sHeight
        End Set
    End Property

    Dim _Dige As Integer
    Public Property Dige As Integer
        Get
            Return _Dige
        End Get
        Set(value As Integer)
            _Dige = value
            ' Values 0 to 3 pick a preset of Mige and Tiange visibility and outer and inner line
            ' thickness; any other value is stored but changes nothing.
            Select Case value
                Case 1
                    ControlAttachProperty.SetMige(VirtualizingItemsControl, Visibility.Visible)
                    ControlAttachProperty.SetTiange(VirtualizingItemsControl, Visibility.Visible)
                    ControlAttachProperty.SetWaixian(VirtualizingItemsControl, New Thickness(0, 0, 1, 1))
                    ControlAttachProperty.SetNeixian(VirtualizingItemsControl, New Thickness(1, 1, 0, 0))
                Case 0
                    ControlAttachProperty.SetMige(VirtualizingItemsControl, Visibility.Collapsed)
                    ControlAttachProperty.SetTiange(VirtualizingItemsControl, Visibility.Visible)
                    ControlAttachProperty.SetWaixian(VirtualizingItemsControl, New Thickness(0, 0, 1, 1))
                    ControlAttachProperty.SetNeixian(VirtualizingItemsControl, New Thickness(1, 1, 0, 0))
                Case 2
                    ControlAttachProperty.SetMige(VirtualizingItemsControl, Visibility.Collapsed)
                    ControlAttachProperty.SetTiange(VirtualizingItemsControl, Visibility.Collapsed)
                    ControlAttachProperty.SetWaixian(VirtualizingItemsControl, New Thickness(0, 0, 1, 1))
                    ControlAttachProperty.SetNeixian(VirtualizingItemsControl, New Thickness(1, 1, 0, 0))
                ' Reads Fangxiang at the moment Dige is set, so assign Fangxiang first. True takes
                ' the left edge from the inner line and the other three edges from the outer one;
                ' False does the same with the bottom edge.
                Case 3
                    Select Case Fangxiang
                        Case True
                            ControlAttachProperty.SetMige(VirtualizingItemsControl, Visibility.Collapsed)
                            ControlAttachProperty.SetTiange(VirtualizingItemsControl, Visibility.Collapsed)
                            ControlAttachProperty.SetWaixian(VirtualizingItemsControl, New Thickness(0, 1, 1, 1))
                            ControlAttachProperty.SetNeixian(VirtualizingItemsControl, New Thickness(1, 0, 0, 0))
                        Case False
                            ControlAttachProperty.SetMige(VirtualizingItemsControl, Visibility.Collapsed)
                            ControlAttachProperty.SetTiange(VirtualizingItemsControl, Visibility.Collapsed)
                            ControlAttachProperty.SetWaixian(VirtualizingItemsControl, New Thickness(1, 1, 1, 0))
                            ControlAttachProperty.SetNeixian(VirtualizingItemsControl, New Thickness(0, 0, 0, 1))
                    End Select


            End Select
        End Set
    End Property
    ''' <summary>
    ''' This default preset is only stored; it reaches the control only when DigeN is assigned.
    ''' </summary>
    Dim _DigeN As P_Dige = New P_Dige With {
            .Id = 0,
            .Name = "田字格",
            .Wai = New Thickness(0, 0, 1, 1),
            .Nei = New Thickness(1, 1, 0, 0),
            .Mi = Visibility.Visible,
            .Tian = Visibility.Visible}
    Public Property DigeN As P_Dige
        Get
            Return _DigeN
        End Get
        Set(value As P_Dige)
            ' Unlike case 3 of Dige, this applies the given preset as it is, without looking at
            ' Fangxiang.
            _DigeN = value
            ControlAttachProperty.SetMige(VirtualizingItemsControl, value.Mi)
            ControlAttachProperty.SetTiange(VirtualizingItemsControl, value.Tian)
            ControlAttachProperty.SetWaixian(VirtualizingItemsControl, value.Wai)
            ControlAttachProperty.SetNeixian(VirtualizingItemsControl, value.Nei)
        End Set
    End Property

    Dim PageIndex As Integer
    Public Property Pindex As Integer
        Get
            Return PageIndex
        End Get
        Set(value As Integer)
            PageIndex = value
            ' Checks for Nothing instead of catching, so a page set before load is kept in
            ' PageIndex and applied by the Loaded handler.
            If _pagerPanel IsNot Nothing Then _pagerPanel.PageIndex = value
        End Set
    End Property

    ''' <summary>
    ''' The default of 100 stays in the field only; the setter treats its value as a fraction from 0
    ''' to 1.
    ''' </summary>
    Dim _DigeOP As Double = 100
    Public Property DigeOP As Double
        Get
            Return _DigeOP
        End Get
        Set(value As Double)
            _DigeOP = value
            Try
                Me.WaiK.Opacity = value
                ' The brush alpha is 255 times the value, so 0.5 gives 127.5, which converts to a
                ' Byte of 128. A value above 1 fails that conversion, and the Catch skips the
                ' brush after the opacity has already been set.
                _VirtualizingItemsControl.BorderBrush = New SolidColorBrush(Windows.Media.Color.FromArgb(255 * value, 0, 0, 0))
            Catch ex As Exception

            End Try
        End Set
    End Property

    Dim _WenziOP As Double = 100
    Public Property WenziOP As Double
        Get
            Return _WenziOP
        End Get
        Set(value As Double)
            _WenziOP = value
            Try
                ControlAttachProperty.SetWenziOp(VirtualizingItemsControl, value)
            Catch ex As Exception

            End Try

        End Set
    End Property
    Dim _SetLab As String = ""
    Public Property SetLab As String
        Get
            Return _SetLab
        End Get
        Set(value As String)
            _SetLab = value
            ' Reruns the label layout so that the footnote shows the new text.
            SetTag()
        End Set
    End Property

    Public ReadOnly Property pCount As Integer
        Get
            ' Number of pages needed for every item: 53 items in a 5 by 5 grid give 53 / 25 =
            ' 2.12, rounded up to 3. Reads _dataSource, so DataSource must have been set.
            Return Math.Ceiling(_dataSource.Count / (_XyNum.Xnum * _XyNum.Ynum))
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        ' The pager panel is generated from the items panel template, so it can be looked up only
        ' after the control has loaded.
        AddHandler Loaded, AddressOf VirtualizingPagerPanelWindowLoaded
    End Sub

    Private Sub VirtualizingPagerPanelWindowLoaded(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Try
            ' The lookup runs only until it succeeds; if any step throws, _pagerPanel stays
            ' Nothing and the next Loaded event tries again.
            If _pagerPanel Is Nothing Then
                ' Builds the control template now so that PART_ItemsPresenter can be found.
                VirtualizingItemsControl.ApplyTemplate()

                Dim itemsPresenter = CType(VirtualizingItemsControl.Template.FindName("PART_ItemsPresenter", VirtualizingItemsControl), ItemsPresenter)

                ' The panel comes from the ItemsPanel template that the presenter instantiates, so
                ' the presenter is passed to FindName as the templated parent.
                _pagerPanel = CType(VirtualizingItemsControl.ItemsPanel.FindName("PART_PagerPanel", itemsPresenter), VirtualizingPagerPanel)
                ' Delivers values that were set before load and that the setters could not pass
                ' on.
                _pagerPanel.Fangxiang = _Fangxiang
                _pagerPanel.ChildHeight = Swh.Height
                _pagerPanel.ChildWidth = Swh.Width
                _pagerPanel.PageIndex = PageIndex
                SetTag()
            End If
        Catch ex As Exception
        End Try

        RaiseEvent ReAction("LoadOk")
    End Sub

    Private Sub FButton_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub VirtualizingItemsControl_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        ' Leaves a 10-unit frame on each side; SetTag subtracts the same 20 when it computes the
        ' margins.
        WaiK.Width = VirtualizingItemsControl.Width + 20
        WaiK.Height = VirtualizingItemsControl.Height + 20
        Trace.WriteLine(Now)
    End Sub


    Private Sub SetTag()
        ' Half of the space left beside and above the framed grid. With PWidth 800, PHeight 1100
        ' and 5 by 5 cells of 100, Lmargin = (800 - 500 - 20) / 2 = 140 and LTmargin = (1100 - 500
        ' - 20) / 2 = 290, so the first branch runs.
        Dim Lmargin = (PWidth - _XyNum.Xnum * Swh.Width - 20) / 2
        Dim LTmargin = (PHeight - _XyNum.Ynum * Swh.Height - 20) / 2
        ' When there is more room above and below, the title is centered across the top and the
        ' labels run along the bottom; otherwise the side margins are larger and the title and
        ' footer run vertically in them.
        If Lmargin < LTmargin Then
            Me.HeadTitle.HorizontalAlignment = Windows.HorizontalAlignment.Center
            ' Places the title halfway into the top margin; an LTmargin of 290 gives a top offset
            ' of 145.
            Me.HeadTitle.Margin = New Windows.Thickness(0, LTmargin / 2, 0, 0)
            Me.HeadTitle.FontFamily = NowFontFamily
            Me.HeadTitle.FontSize = 24
            Me.HeadTitle.Width = Me.HeadTitle.FontSize * 12
            Me.HeadTitle.Height = Me.HeadTitle.FontSize * 1.5

            Me.Footnote.FontFamily = NowFontFamily
            Me.Footnote.FontSize = 18
            Me.Footnote.Width = Me.Footnote.FontSize * 10

            Me.Footnote.Height = Me.Footnote.FontSize * 1.5
            Me.Footnote.HorizontalAlignment = Windows.HorizontalAlignment.Left
            ' With LTmargin 290 the bottom margin is 290 - 27 = 263, so the 27-unit-high footnote
            ' fills the last line of the bottom margin, next to the frame.
            Me.Footnote.Margin = New Thickness(Lmargin, 0, 0, LTmargin - Me.Footnote.FontSize * 1.5)
            Me.Footnote.Text = "本页字体：" & _SetLab
            Me.Footnote.VerticalAlignment = Windows.VerticalAlignment.Bottom

            Me.FootUrl.HorizontalAlignment = Windows.HorizontalAlignment.Right
            Me.FootUrl.VerticalAlignment = Windows.VerticalAlignment.Bottom
            Me.FootUrl.FontSize = 12
            ' Takes the footnote's line height, so both labels get the same bottom offset.
            Me.FootUrl.Margin = New Thickness(0, 0, Lmargin, LTmargin - Me.Footnote.FontSize * 1.5)
            Dim m_rot As New System.Windows.Media.RotateTransform(0)
            ' A zero rotation replaces the 90-degree one that the other branch may have left.
            Me.FootUrl.RenderTransform = m_rot
        Else

            Me.HeadTitle.HorizontalAlignment = Windows.HorizontalAlignment.Right
            Me.HeadTitle.FontSize = 30
            ' Places the 36-unit-wide title column about halfway into the right margin: an Lmargin
            ' of 140 gives 70 - 15 = 55.
            Me.HeadTitle.Margin = New Windows.Thickness(0, LTmargin, Lmargin / 2 - Me.HeadTitle.FontSize / 2, 0)
            Me.HeadTitle.FontFamily = NowFontFamily

            Me.HeadTitle.Height = Me.HeadTitle.FontSize * 20
            Me.HeadTitle.Width = Me.HeadTitle.FontSize * 1.2

            Me.Footnote.FontFamily = NowFontFamily
            Me.Footnote.FontSize = 20
            Me.Footnote.Width = Me.Footnote.FontSize * 1.5

            Me.Footnote.Height = Me.Footnote.FontSize * 12
            Me.Footnote.HorizontalAlignment = Windows.HorizontalAlignment.Left
            ' The left offset uses the control's own FontSize, not the footnote's.
            Me.Footnote.Margin = New Thickness(Lmargin - Me.FontSize * 2, 0, 0, LTmargin)
            Me.Footnote.Text = "本页字体" & _SetLab

            ' Subtracts FootUrl's own Width and Height because the 90-degree turn below is a
            ' render transform, which does not change the space that layout reserves for the
            ' label.
            Me.FootUrl.Margin = New Thickness(0, 0, Lmargin - Me.FootUrl.Width - Me.FootUrl.Height, LTmargin + Me.FootUrl.Width)
            Dim m_rot As New System.Windows.Media.RotateTransform(90)
            Me.FootUrl.RenderTransform = m_rot
        End If
        TagisFinished = True
    End Sub
    Public Sub SaveImg(ByVal id As Integer)
        ' The file name is a timestamp to the second, so two saves within the same second target
        ' the same path.
        Dim timenow As String = Format(Now, "yyyyMMddHHmmss")
        Dim m_gtb As GridToBmp = New GridToBmp
        ' Only a positive id writes a file; zero or a negative id does nothing.
        If id > 0 Then
            m_gtb.RenderVisualToBitmap(System.AppDomain.CurrentDomain.BaseDirectory & "\我的字帖\" & timenow & ".png ", NewZitie, 300)
        End If

    End Sub
    Public Function SaveMem() As Bitmap
        Dim m_gtb As GridToBmp = New GridToBmp
        ' Renders the same NewZitie element that the file exports use, but returns a Bitmap in
        ' memory.
        Return m_gtb.BitmapImage2Bitmap(NewZitie, 300)

    End Function
    Public Sub SaveBtm(ByVal p As String, ByVal path As String)
        Dim m_gtb As GridToBmp = New GridToBmp
        Dim m_ford As Ford = New Ford
        ' Called with the target folder before the image is rendered into it.
        m_ford.BuildMoreFord(path)


        m_gtb.RenderVisualToBitmap(path & "\" & p & ".png ", NewZitie, 300)

    End Sub
    Private Sub NewZitie_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles NewZitie.SizeChanged

    End Sub
End Class
