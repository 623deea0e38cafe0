Namespace Models.Data

    ''' <summary>
    ''' Company name, default uso CFDI and the two SAT catalogs that GET cfdidata answers.
    ''' </summary>
    Public Class CFDIData
        Public Property nombre As String
        Public Property defaultUsoCfdi As String
        Public Property usosCfdi As List(Of UsoCFDI)
        Public Property regimenFiscales As List(Of RegimenFiscal)
    End Class

    ''' <summary>
    ''' The code comes first: FillDropDownLists takes column 0 as the value.
    ''' </summary>
    Public Class UsoCFDI
        Public Property c_UsoCFDI As String
        Public Property Descripcion As String
    End Class

    Public Class RegimenFiscal
        Public Property c_RegimenFiscal As String
        Public Property Descripcion As String
    End Class

End Namespace
