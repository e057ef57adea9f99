''' <summary>
''' One invoice line; LineTotal is stored as given, not derived here from Quantity and Price.
''' </summary>
Public Class InvoiceItem
    Public Property Quantity As Decimal
    Public Property Description As String
    Public Property Price As Decimal
    Public Property LineTotal As Decimal
End Class
