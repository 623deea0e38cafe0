Imports FacturacionWeb.Models.Data

Namespace Models.Sierra

    ''' <summary>
    ''' What the site reads from Sierra/Url.txt and the back end, kept for every request.
    ''' </summary>
    Public Module VariablesGlobales
        Public mStrLogpath As String
        Public backendServer As String
        Public backendApiKey As String
        Public defaultUsoCfdi As String
        Public defCboUsoCfdi As Integer
        Public usosCFDI As List(Of UsoCFDI)
        Public regimenFiscales As List(Of RegimenFiscal)
    End Module

End Namespace
