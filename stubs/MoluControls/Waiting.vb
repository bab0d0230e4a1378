' Stand-in for MoluControls.Waiting of the maker's control library, which is not part of this
' source: a pale cover with a line of text, shown over the pages while they are rebuilt.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class Waiting
    Inherits Border

    Sub New()
        Background = New SolidColorBrush(Color.FromArgb(160, 255, 255, 255))
        Child = New TextBlock With {.Text = "正在生成字帖……", .FontSize = 24,
            .HorizontalAlignment = HorizontalAlignment.Center, .VerticalAlignment = VerticalAlignment.Center}
    End Sub
End Class
