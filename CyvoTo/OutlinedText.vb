Imports System.Globalization
Imports System.Windows
Imports System.Windows.Media

''' <summary>
''' Draws Text as glyph outlines in Font at FontSize, filled with Fill and stroked with Stroke at
''' StrokeThickness, and is measured to its text.
''' </summary>
Public Class OutlinedText
    Inherits FrameworkElement

    ''' <summary>
    ''' Both makes a change of Text, Font or FontSize re-run MeasureOverride as well as OnRender,
    ''' because those three change the glyphs and so the element's size; Fill, Stroke and
    ''' StrokeThickness only change the paint, so they take AffectsRender alone.
    ''' </summary>
    Private Const Both = FrameworkPropertyMetadataOptions.AffectsMeasure Or FrameworkPropertyMetadataOptions.AffectsRender

    Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register("Text", GetType(String), GetType(OutlinedText), New FrameworkPropertyMetadata("", Both))
    Public Shared ReadOnly FillProperty As DependencyProperty = DependencyProperty.Register("Fill", GetType(Brush), GetType(OutlinedText), New FrameworkPropertyMetadata(Brushes.Black, FrameworkPropertyMetadataOptions.AffectsRender))
    Public Shared ReadOnly StrokeProperty As DependencyProperty = DependencyProperty.Register("Stroke", GetType(Brush), GetType(OutlinedText), New FrameworkPropertyMetadata(Brushes.Black, FrameworkPropertyMetadataOptions.AffectsRender))
    ''' <summary>
    ''' The default must be the Double 0.0, not 0: Register checks that the default matches
    ''' GetType(Double) and throws on an Integer.
    ''' </summary>
    Public Shared ReadOnly StrokeThicknessProperty As DependencyProperty = DependencyProperty.Register("StrokeThickness", GetType(Double), GetType(OutlinedText), New FrameworkPropertyMetadata(0.0, FrameworkPropertyMetadataOptions.AffectsRender))
    ''' <summary>
    ''' The font defaults are read from SystemFonts once, when these shared fields are first
    ''' initialised, so a later change of the system font does not reach elements that keep the
    ''' default.
    ''' </summary>
    Public Shared ReadOnly FontProperty As DependencyProperty = DependencyProperty.Register("Font", GetType(FontFamily), GetType(OutlinedText), New FrameworkPropertyMetadata(SystemFonts.MessageFontFamily, Both))
    Public Shared ReadOnly FontSizeProperty As DependencyProperty = DependencyProperty.Register("FontSize", GetType(Double), GetType(OutlinedText), New FrameworkPropertyMetadata(SystemFonts.MessageFontSize, Both))

    ''' <summary>
    ''' These wrappers only pass through GetValue and SetValue; bindings, styles and XAML set the
    ''' dependency property directly and skip the setter, so no extra logic belongs here.
    ''' </summary>
    Public Property Text As String
        Get
            Return GetValue(TextProperty)
        End Get
        Set(value As String)
            SetValue(TextProperty, value)
        End Set
    End Property

    Public Property Fill As Brush
        Get
            Return GetValue(FillProperty)
        End Get
        Set(value As Brush)
            SetValue(FillProperty, value)
        End Set
    End Property

    Public Property Stroke As Brush
        Get
            Return GetValue(StrokeProperty)
        End Get
        Set(value As Brush)
            SetValue(StrokeProperty, value)
        End Set
    End Property

    Public Property StrokeThickness As Double
        Get
            Return GetValue(StrokeThicknessProperty)
        End Get
        Set(value As Double)
            SetValue(StrokeThicknessProperty, value)
        End Set
    End Property

    Public Property Font As FontFamily
        Get
            Return GetValue(FontProperty)
        End Get
        Set(value As FontFamily)
            SetValue(FontProperty, value)
        End Set
    End Property

    Public Property FontSize As Double
        Get
            Return GetValue(FontSizeProperty)
        End Get
        Set(value As Double)
            SetValue(FontSizeProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Measure and render both call this, so the size reported and the outline drawn come from the
    ''' same current values. A null Text becomes "" because FormattedText refuses a null string, and
    ''' PixelsPerDip comes from the element's own DPI so glyph metrics match the monitor.
    ''' </summary>
    Private Function GetText() As FormattedText
        Return New FormattedText(If(Text, ""), CultureInfo.CurrentUICulture, FlowDirection.LeftToRight,
                                 New Typeface(Font, FontStyles.Normal, FontWeights.Normal, FontStretches.Normal),
                                 FontSize, Fill, VisualTreeHelper.GetDpi(Me).PixelsPerDip)
    End Function

    Protected Overrides Function MeasureOverride(availableSize As Size) As Size
        Dim ft = GetText()
        ' The available size is ignored, and trailing spaces count: "A " is wider than "A" by one
        ' space.
        Return New Size(ft.WidthIncludingTrailingWhitespace, ft.Height)
    End Function

    Protected Overrides Sub OnRender(dc As DrawingContext)
        ' The geometry starts at (0, 0), so the text's top-left sits at the element's top-left; a
        ' new Pen is built on every render from the current Stroke and StrokeThickness.
        dc.DrawGeometry(Fill, New Pen(Stroke, StrokeThickness), GetText().BuildGeometry(New Point(0, 0)))
    End Sub
End Class
