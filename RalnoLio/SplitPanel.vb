' Custom WPF panel that lays its children side by side in equal-width columns, each as tall as the
' panel. Measure requests the widest child's width times the child count. Arrange splits the final
' width evenly and rejects an unbounded size.
Imports System.Windows
Imports System.Windows.Controls

Public Class SplitPanel
    Inherits Panel

    Protected Overrides Function MeasureOverride(availableSize As Size) As Size
        Dim most As New Size(0, 0)
        For Each item In InternalChildren
            DirectCast(item, UIElement).Measure(availableSize)
            most = New Size(Math.Max(most.Width, item.DesiredSize.Width), Math.Max(most.Height, item.DesiredSize.Height))
        Next
        ' Every child gets an equal share, so the panel asks for the widest child times the count.
        Return New Size(most.Width * InternalChildren.Count, most.Height)
    End Function

    Protected Overrides Function ArrangeOverride(finalSize As Size) As Size
        If Double.IsInfinity(finalSize.Height) OrElse Double.IsInfinity(finalSize.Width) Then
            Throw New InvalidOperationException("容器的宽和高必须是确定值")
        End If

        If Children.Count > 0 Then
            ' Worked split: a final width of 300 with three children gives slots 100 wide at x 0,
            ' 100 and 200.
            Dim itemWidth As Double = finalSize.Width / Me.Children.Count
            For m As Integer = 0 To InternalChildren.Count - 1
                Dim rc As New Rect(m * itemWidth, 0, itemWidth, finalSize.Height)
                InternalChildren(m).Arrange(rc)
            Next
        End If
        Return MyBase.ArrangeOverride(finalSize)
    End Function
End Class
