' Stand-in for MoluControls.ResourcePager of the maker's control library, which is not part of
' this source: previous and next buttons around a label of the page shown.
Imports System.Windows
Imports System.Windows.Controls

Public Class ResourcePager
    Inherits StackPanel

    Public Shared ReadOnly PageSizeProperty As DependencyProperty = DependencyProperty.Register("PageSize", GetType(Integer), GetType(ResourcePager), New PropertyMetadata(0, AddressOf Changed))
    Public Shared ReadOnly TotalItemsCountProperty As DependencyProperty = DependencyProperty.Register("TotalItemsCount", GetType(Integer), GetType(ResourcePager), New PropertyMetadata(0, AddressOf Changed))
    Public Shared ReadOnly PageIndexProperty As DependencyProperty = DependencyProperty.Register("PageIndex", GetType(Integer), GetType(ResourcePager), New PropertyMetadata(0, AddressOf Changed))

    Private ReadOnly Label As New TextBlock With {.Margin = New Thickness(8, 0, 8, 0), .VerticalAlignment = VerticalAlignment.Center}

    Public Property PageSize As Integer
        Get
            Return GetValue(PageSizeProperty)
        End Get
        Set(value As Integer)
            SetValue(PageSizeProperty, value)
        End Set
    End Property

    Public Property TotalItemsCount As Integer
        Get
            Return GetValue(TotalItemsCountProperty)
        End Get
        Set(value As Integer)
            SetValue(TotalItemsCountProperty, value)
        End Set
    End Property

    Public Property PageIndex As Integer
        Get
            Return GetValue(PageIndexProperty)
        End Get
        Set(value As Integer)
            SetValue(PageIndexProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Pages needed for TotalItemsCount items, PageSize a page.
    ''' </summary>
    Private ReadOnly Property PageCount As Integer
        Get
            If PageSize <= 0 Then Return 0
            Return CInt(Math.Ceiling(TotalItemsCount / PageSize))
        End Get
    End Property

    Sub New()
        Orientation = Orientation.Horizontal
        Dim prev As New Button With {.Content = "上一页"}
        Dim nxt As New Button With {.Content = "下一页"}
        AddHandler prev.Click, Sub() If PageIndex > 0 Then PageIndex -= 1
        AddHandler nxt.Click, Sub() If PageIndex < PageCount - 1 Then PageIndex += 1
        Children.Add(prev)
        Children.Add(Label)
        Children.Add(nxt)
        Show()
    End Sub

    Private Shared Sub Changed(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        CType(d, ResourcePager).Show()
    End Sub

    ''' <summary>
    ''' Keeps PageIndex within the page count and labels the page shown.
    ''' </summary>
    Private Sub Show()
        If PageCount > 0 AndAlso PageIndex > PageCount - 1 Then PageIndex = PageCount - 1
        Label.Text = "第 " & If(PageCount = 0, 0, PageIndex + 1) & " / " & PageCount & " 页"
    End Sub
End Class
