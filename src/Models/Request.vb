Imports FacturacionWeb.Models.Data

Namespace Models.Request

    ''' <summary>
    ''' A customer's tax data, sent by PUT rfcclientes/{rfc} and answered in RfcClientResponse.clients.
    ''' </summary>
    Public Class RfcNewClientData
        Public Property rfc As String
        Public Property nombre As String
        Public Property calle As String
        Public Property numero As String
        Public Property colonia As String
        Public Property ciudad As String
        Public Property municipio As String
        Public Property estado As String
        Public Property pais As String
        Public Property codigoPostal As String
        Public Property email As String
        Public Property cc As String
        ''' <summary>
        ''' This is a nested object, not a plain code. Backend.vb takes
        ''' regimenFiscal.c_RegimenFiscal from it for the invoice's RegimenFiscalReceptor.
        ''' </summary>
        Public Property regimenFiscal As RegimenFiscal
    End Class

    ''' <summary>
    ''' Body of POST rfcfacturar. Backend.vb reads nota, rfc and usoCFDI from it, and answers 409
    ''' for a ticket that is already invoiced and 404 for an rfc that PUT rfcclientes has not
    ''' stored.
    ''' </summary>
    Public Class RfcFacturarTicket
        Public Property rfc As String
        Public Property correo As String
        Public Property nota As String
        Public Property usoCFDI As String
    End Class

End Namespace
