' Fills a FlowDocument order template with one table row per order line. Render takes an
' OrderMaster passed as Object, finds the template's row group and cell style by name, and appends
' seven styled cells for each OrderDetail. OrderMaster owns the detail list and derives the order
' total from it, while OrderDetail only holds the values of one line.
Imports System.Windows.Documents
Imports System.Globalization
Imports System.Windows

Public Class OrderData

End Class

Class OrderDocumentRenderer
    Implements IDocumentRenderer
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Requires data to be an OrderMaster, since DirectCast throws InvalidCastException otherwise,
    ''' and requires the document to hold a TableRowGroup named rowsDetails. Rows are appended after
    ''' any rows already in the group, and an empty OrderDetails list adds none.
    ''' </summary>
    Public Sub Render(doc As FlowDocument, data As Object) Implements IDocumentRenderer.Render
        Dim rowsDetails As TableRowGroup = TryCast(doc.FindName("rowsDetails"), TableRowGroup)
        ' One Style instance is looked up once and shared by every cell. When the key is missing
        ' the indexer gives Nothing, which leaves the cells unstyled.
        Dim cellStyle As Style = TryCast(doc.Resources("BorderedCell"), Style)
        For Each detail As OrderDetail In (DirectCast(data, OrderMaster)).OrderDetails
            Dim row As New TableRow()
            ' Cells are added in a fixed order: Sku, Spec, Number, Unit, UnitPrice, line total,
            ' Description. This order decides which column each value lands in.
            Dim cell As New TableCell(New Paragraph(New Run(detail.Sku)))
            cell.Style = cellStyle
            row.Cells.Add(cell)
            cell = New TableCell(New Paragraph(New Run(detail.Spec)))
            cell.Style = cellStyle
            row.Cells.Add(cell)
            ' InvariantCulture keeps '.' as the decimal separator on any machine culture, so 2.5
            ' prints as "2.5" and not "2,5".
            cell = New TableCell(New Paragraph(New Run(detail.Number.ToString(CultureInfo.InvariantCulture))))
            cell.Style = cellStyle
            row.Cells.Add(cell)
            cell = New TableCell(New Paragraph(New Run(detail.Unit)))
            cell.Style = cellStyle
            row.Cells.Add(cell)
            cell = New TableCell(New Paragraph(New Run(detail.UnitPrice.ToString(CultureInfo.InvariantCulture))))
            cell.Style = cellStyle
            row.Cells.Add(cell)
            ' The line total is computed here and not stored. Number 3 times UnitPrice 2.50 gives
            ' "7.50", because Decimal multiplication keeps the scale of both factors. Unlike
            ' TotalPrice, it does not include Freight.
            cell = New TableCell(New Paragraph(New Run((detail.Number * detail.UnitPrice).ToString(CultureInfo.InvariantCulture))))
            cell.Style = cellStyle
            row.Cells.Add(cell)
            cell = New TableCell(New Paragraph(New Run(detail.Description)))
            cell.Style = cellStyle
            row.Cells.Add(cell)
            rowsDetails.Rows.Add(row)
        Next
    End Sub
End Class

Public Class OrderMaster
    Private m_OrderNo As String
    Public Property OrderNo() As String
        Get
            Return m_OrderNo
        End Get
        Set(value As String)
            m_OrderNo = value
        End Set
    End Property
    Private m_CustomerName As String
    Public Property CustomerName() As String
        Get
            Return m_CustomerName
        End Get
        Set(value As String)
            m_CustomerName = value
        End Set
    End Property
    Private m_ShipAddress As String
    Public Property ShipAddress() As String
        Get
            Return m_ShipAddress
        End Get
        Set(value As String)
            m_ShipAddress = value
        End Set
    End Property
    Private m_Express As String
    Public Property Express() As String
        Get
            Return m_Express
        End Get
        Set(value As String)
            m_Express = value
        End Set
    End Property
    Private m_Freight As Decimal
    Public Property Freight() As Decimal
        Get
            Return m_Freight
        End Get
        Set(value As Decimal)
            m_Freight = value
        End Set
    End Property
    ''' <summary>
    ''' The public field and OrderDetails return the same list, so items added through either one
    ''' are seen by Render and TotalPrice.
    ''' </summary>
    Public m_orderDetails As New List(Of OrderDetail)()
    Public ReadOnly Property OrderDetails() As List(Of OrderDetail)
        Get
            Return Me.m_orderDetails
        End Get
    End Property
    Public ReadOnly Property TotalPrice() As Decimal
        Get
            Return Me.m_orderDetails.Sum(Function(o) o.UnitPrice * o.Number) + Freight
        End Get
    End Property
End Class


Public Class OrderDetail
    Private m_Sku As String
    Public Property Sku() As String
        Get
            Return m_Sku
        End Get
        Set(value As String)
            m_Sku = value
        End Set
    End Property
    Private m_Spec As String
    Public Property Spec() As String
        Get
            Return m_Spec
        End Get
        Set(value As String)
            m_Spec = value
        End Set
    End Property
    ''' <summary>
    ''' Decimal, so fractional quantities such as 1.5 stay exact when multiplied by UnitPrice.
    ''' </summary>
    Private m_Number As Decimal
    Public Property Number() As Decimal
        Get
            Return m_Number
        End Get
        Set(value As Decimal)
            m_Number = value
        End Set
    End Property
    Private m_Unit As String
    Public Property Unit() As String
        Get
            Return m_Unit
        End Get
        Set(value As String)
            m_Unit = value
        End Set
    End Property
    Private m_UnitPrice As Decimal
    Public Property UnitPrice() As Decimal
        Get
            Return m_UnitPrice
        End Get
        Set(value As Decimal)
            m_UnitPrice = value
        End Set
    End Property
    Private m_Description As String
    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(value As String)
            m_Description = value
        End Set
    End Property
End Class
