Imports System.Collections.Specialized
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives

''' <summary>
''' Items panel that shows one page of cells, ChildWidth by ChildHeight, as many as fit in the
''' panel (PageSize), and realises only the containers of page PageIndex. Fangxiang True runs the
''' items in columns from the right, top to bottom; False in rows from the left.
''' </summary>
Public Class VirtualizingPagerPanel
    Inherits VirtualizingPanel

    ''' <summary>
    ''' Layout makes a change of ChildWidth, ChildHeight, Fangxiang or PageIndex re-measure and
    ''' re-arrange, so turning the page regenerates the containers.
    ''' </summary>
    Private Const Layout = FrameworkPropertyMetadataOptions.AffectsMeasure Or FrameworkPropertyMetadataOptions.AffectsArrange

    Public Shared ReadOnly ChildWidthProperty As DependencyProperty = DependencyProperty.Register("ChildWidth", GetType(Double), GetType(VirtualizingPagerPanel), New FrameworkPropertyMetadata(50.0, Layout))
    Public Shared ReadOnly ChildHeightProperty As DependencyProperty = DependencyProperty.Register("ChildHeight", GetType(Double), GetType(VirtualizingPagerPanel), New FrameworkPropertyMetadata(50.0, Layout))
    Public Shared ReadOnly FangxiangProperty As DependencyProperty = DependencyProperty.Register("Fangxiang", GetType(Boolean), GetType(VirtualizingPagerPanel), New FrameworkPropertyMetadata(False, Layout))
    Public Shared ReadOnly PageIndexProperty As DependencyProperty = DependencyProperty.Register("PageIndex", GetType(Integer), GetType(VirtualizingPagerPanel), New FrameworkPropertyMetadata(0, Layout))
    ''' <summary>
    ''' Only this class holds the keys, so outside code can read and bind PageSize and ChildrenCount
    ''' but cannot set them; both change only when MeasureOverride runs.
    ''' </summary>
    Private Shared ReadOnly PageSizeKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly("PageSize", GetType(Integer), GetType(VirtualizingPagerPanel), New PropertyMetadata(0))
    Public Shared ReadOnly PageSizeProperty As DependencyProperty = PageSizeKey.DependencyProperty
    Private Shared ReadOnly ChildrenCountKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly("ChildrenCount", GetType(Integer), GetType(VirtualizingPagerPanel), New PropertyMetadata(0))
    Public Shared ReadOnly ChildrenCountProperty As DependencyProperty = ChildrenCountKey.DependencyProperty

    ''' <summary>
    ''' MeasureOverride sets these and ArrangeOverride reuses them, which holds because WPF measures
    ''' before it arranges.
    ''' </summary>
    Private Cols As Integer = 1
    Private Rows As Integer = 1

    Public Property ChildWidth As Double
        Get
            Return GetValue(ChildWidthProperty)
        End Get
        Set(value As Double)
            SetValue(ChildWidthProperty, value)
        End Set
    End Property

    Public Property ChildHeight As Double
        Get
            Return GetValue(ChildHeightProperty)
        End Get
        Set(value As Double)
            SetValue(ChildHeightProperty, value)
        End Set
    End Property

    Public Property Fangxiang As Boolean
        Get
            Return GetValue(FangxiangProperty)
        End Get
        Set(value As Boolean)
            SetValue(FangxiangProperty, value)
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

    Public ReadOnly Property PageSize As Integer
        Get
            Return GetValue(PageSizeProperty)
        End Get
    End Property

    Public ReadOnly Property ChildrenCount As Integer
        Get
            Return GetValue(ChildrenCountProperty)
        End Get
    End Property

    ''' <summary>
    ''' Cells that fit along a side; one where the side is unbounded or too small.
    ''' </summary>
    Private Shared Function Fit(ByVal side As Double, ByVal cell As Double) As Integer
        If Double.IsInfinity(side) OrElse cell <= 0 Then Return 1
        ' The 0.001 tolerance keeps rounding error from losing a cell: side 149.99 with cell 50
        ' gives 2.9998 + 0.001, floor 3. Side 230 gives 4; side 30 gives 0, raised to 1, so
        ' PageSize is never 0.
        Return Math.Max(1, CInt(Math.Floor(side / cell + 0.001)))
    End Function

    Protected Overrides Function MeasureOverride(availableSize As Size) As Size
        Dim owner = ItemsControl.GetItemsOwner(Me)
        ' Without an owning ItemsControl, as when the panel is not an items host, the count is 0
        ' and no containers are made.
        Dim count As Integer = If(owner Is Nothing, 0, owner.Items.Count)
        Cols = Fit(availableSize.Width, ChildWidth)
        Rows = Fit(availableSize.Height, ChildHeight)
        SetValue(PageSizeKey, Cols * Rows)
        SetValue(ChildrenCountKey, count)

        ' A negative PageIndex counts as page 0, and a page past the end clamps first to count, so
        ' last ends below first and nothing is generated. With 23 items, 4 columns and 3 rows,
        ' page 1 gives first 12 and last min(24, 23) - 1 = 22.
        Dim first = Math.Min(Math.Max(PageIndex, 0) * Cols * Rows, count)
        Dim last = Math.Min(first + Cols * Rows, count) - 1
        Dim gen = ItemContainerGenerator
        ' Containers of other pages go first, so that the page's own keep their places.
        For i = InternalChildren.Count - 1 To 0 Step -1
            ' The loop runs backwards so that removing child i does not shift the positions of
            ' children not yet visited.
            Dim itemIndex = gen.IndexFromGeneratorPosition(New GeneratorPosition(i, 0))
            If itemIndex < first OrElse itemIndex > last Then
                gen.Remove(New GeneratorPosition(i, 0), 1)
                RemoveInternalChildRange(i, 1)
            End If
        Next
        If last >= first Then
            Dim pos = gen.GeneratorPositionFromIndex(first)
            ' An offset of 0 means the item's container already exists at pos.Index; otherwise
            ' pos.Index is the realised container before it, so the new one goes right after.
            Dim childIndex = If(pos.Offset = 0, pos.Index, pos.Index + 1)
            ' True lets the generator return containers that already exist, with isNew False,
            ' instead of skipping them; the Using block ends the generation run.
            Using gen.StartAt(pos, GeneratorDirection.Forward, True)
                For i = first To last
                    Dim isNew As Boolean
                    Dim child = CType(gen.GenerateNext(isNew), UIElement)
                    If isNew Then
                        ' Inserting at childIndex keeps InternalChildren in item order, matching
                        ' the generator's positions; the container is prepared once it is in the
                        ' tree.
                        If childIndex >= InternalChildren.Count Then AddInternalChild(child) Else InsertInternalChild(childIndex, child)
                        gen.PrepareItemContainer(child)
                    End If
                    ' Every child is measured at exactly one cell, whatever it asks for.
                    child.Measure(New Size(ChildWidth, ChildHeight))
                    childIndex += 1
                Next
            End Using
        End If
        ' An unbounded side reports the cells that fit along it, which Fit makes one, so an
        ' unbounded width reports ChildWidth; a bounded side takes all of the space offered.
        Return New Size(If(Double.IsInfinity(availableSize.Width), Cols * ChildWidth, availableSize.Width),
                        If(Double.IsInfinity(availableSize.Height), Rows * ChildHeight, availableSize.Height))
    End Function

    Protected Overrides Function ArrangeOverride(finalSize As Size) As Size
        Dim gen = ItemContainerGenerator
        Dim first = Math.Max(PageIndex, 0) * Cols * Rows
        For i = 0 To InternalChildren.Count - 1
            ' p is the item's place within the page, from 0 to PageSize - 1.
            Dim p = gen.IndexFromGeneratorPosition(New GeneratorPosition(i, 0)) - first
            Dim col, row As Integer
            ' With 4 columns and 3 rows, p = 4 gives column 4 - 1 - 1 = 2 and row 1 here, the
            ' second column from the right; otherwise row 1 and column 0.
            If Fangxiang Then
                col = Cols - 1 - p \ Rows
                row = p Mod Rows
            Else
                row = p \ Cols
                col = p Mod Cols
            End If
            InternalChildren(i).Arrange(New Rect(col * ChildWidth, row * ChildHeight, ChildWidth, ChildHeight))
        Next
        Return finalSize
    End Function

    Protected Overrides Sub OnItemsChanged(sender As Object, args As ItemsChangedEventArgs)
        Select Case args.Action
            Case NotifyCollectionChangedAction.Remove, NotifyCollectionChangedAction.Replace, NotifyCollectionChangedAction.Move
                ' The removed items' containers leave InternalChildren at the generator's
                ' position, so the children stay matched to it; other actions change no children
                ' here.
                RemoveInternalChildRange(args.Position.Index, args.ItemUICount)
        End Select
    End Sub
End Class
