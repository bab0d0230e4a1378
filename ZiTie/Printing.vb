Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Markup
Imports System.Printing
Imports CyvoTo

''' <summary>
''' Fills a loaded FlowDocument with data.
''' </summary>
Public Interface IDocumentRenderer
    Sub Render(ByVal doc As FlowDocument, ByVal data As Object)
End Interface

''' <summary>
''' Renders a List(Of System.Drawing.Bitmap), one picture a page, each filling the page.
''' </summary>
Public Class ImageRender
    Implements IDocumentRenderer

    Public Sub Render(doc As FlowDocument, data As Object) Implements IDocumentRenderer.Render
        Dim first As Boolean = True
        For Each bmp As System.Drawing.Bitmap In DirectCast(data, List(Of System.Drawing.Bitmap))
            Dim img As New Controls.Image With {.Source = BitMapUtilities.ToImageSource(bmp), .Stretch = Media.Stretch.Uniform,
                .Width = doc.PageWidth - doc.PagePadding.Left - doc.PagePadding.Right,
                .Height = doc.PageHeight - doc.PagePadding.Top - doc.PagePadding.Bottom}
            doc.Blocks.Add(New BlockUIContainer(img) With {.Margin = New Thickness(0), .BreakPageBefore = Not first})
            first = False
        Next
    End Sub
End Class

''' <summary>
''' Previews, once shown, the document that LoadDocumentAndRender makes for a page size.
''' </summary>
Public Class PrintPreviewWindow
    Inherits Window

    Private ReadOnly PageMedia As PageMediaSize

    Sub New(ByVal template As String, ByVal size As PageMediaSize, ByVal data As Object, ByVal renderer As IDocumentRenderer)
        PageMedia = size
        AddHandler Loaded, Sub() Content = New FlowDocumentPageViewer With {.Document = LoadDocumentAndRender(template, data, renderer)}
    End Sub

    ''' <summary>
    ''' Loads the FlowDocument template (a XAML file of this program), sizes it to the page and
    ''' renders data into it.
    ''' </summary>
    Public Function LoadDocumentAndRender(ByVal template As String, ByVal data As Object, ByVal renderer As IDocumentRenderer) As FlowDocument
        Dim doc = DirectCast(Application.LoadComponent(New Uri(template, UriKind.Relative)), FlowDocument)
        doc.PageWidth = PageMedia.Width.Value
        doc.PageHeight = PageMedia.Height.Value
        doc.ColumnWidth = doc.PageWidth
        renderer.Render(doc, data)
        Return doc
    End Function
End Class
