Imports FacturacionWeb.Models.Request

Namespace Models.Response

    ''' <summary>
    ''' Answer of GET rfcticket/{nota}. When factura is True, Backend.vb sends datosFactura and no
    ''' amounts, so subtotal, iva and total stay at 0.
    ''' </summary>
    Public Class RfcTicketResponse
        Public Property status As Boolean
        Public Property msg As String
        Public Property factura As Boolean
        Public Property nota As String
        Public Property subtotal As Decimal
        Public Property iva As Decimal
        Public Property total As Decimal
        Public Property datosFactura As RespFactura
    End Class

    ''' <summary>
    ''' A known RFC gives count 1 with a single client. A 404 gives count 0 and msg.
    ''' </summary>
    Public Class RfcClientResponse
        Public Property count As Integer
        Public Property msg As String
        Public Property clients As List(Of RfcNewClientData)
    End Class

    ''' <summary>
    ''' An invoice as POST rfcfacturar answers it, and as RfcTicketResponse.datosFactura repeats it.
    ''' </summary>
    Public Class RespFactura
        Public Property msg As String
        Public Property fileName As String
        Public Property serie As String
        Public Property folio As Integer
        ''' <summary>
        ''' PDF and XML bytes as Base64. fileName has no extension and is serie, the folio padded to
        ''' eight digits, "_" and the RFC, for example A00000042_FACT850505AB1.
        ''' </summary>
        Public Property pdfFile64 As String
        Public Property xmlFile64 As String
    End Class

End Namespace
