''' <summary>
''' Checks three helpers of the site. claseImporteAtexto turns an amount into Spanish words, with
''' the cents as NN/100 and a currency suffix. claseRedondeo rounds to a given number of places.
''' _Default.Text_To_DataTable reads a delimited file into a DataTable, with or without a header
''' line.
''' </summary>
Public Class ImporteAtextoTests

    ''' <summary>
    ''' Sets the amount and the currency (P for pesos and D for dollars in these cases), runs the
    ''' conversion, and only then reads Clase_StrImporte.
    ''' </summary>
    Private Shared Function EnLetra(importe As Double, Optional moneda As String = "P") As String
        Dim conversion As New claseImporteAtexto With {.Clase_DblImporte = importe, .Clase_StrMoneda = moneda}
        conversion.Clase_ConvierteImporteAtexto()
        Return conversion.Clase_StrImporte
    End Function

    ''' <summary>
    ''' The cents are rounded to two places before the words are built. 10.256 gives 26/100, and
    ''' 999.999 becomes 1000.00, which reads UN MIL with 00/100. Whole millions put DE before the
    ''' currency.
    ''' </summary>
    <Theory>
    <InlineData(100, "(CIEN PESOS 00/100 M.N.)")>
    <InlineData(1, "(UN PESO 00/100 M.N.)")>
    <InlineData(10.256, "(DIEZ PESOS 26/100 M.N.)")>
    <InlineData(45, "(CUARENTA Y CINCO PESOS 00/100 M.N.)")>
    <InlineData(117, "(CIENTO DIEZ Y SIETE PESOS 00/100 M.N.)")>
    <InlineData(921, "(NOVECIENTOS VEINTE Y UN PESOS 00/100 M.N.)")>
    <InlineData(5000, "(CINCO MIL PESOS 00/100 M.N.)")>
    <InlineData(1001, "(UN MIL UN PESOS 00/100 M.N.)")>
    <InlineData(12345.6, "(DOCE MIL TRESCIENTOS CUARENTA Y CINCO PESOS 60/100 M.N.)")>
    <InlineData(205045, "(DOSCIENTOS CINCO MIL CUARENTA Y CINCO PESOS 00/100 M.N.)")>
    <InlineData(1000000, "(UN MILLON DE PESOS 00/100 M.N.)")>
    <InlineData(2000000, "(DOS MILLONES DE PESOS 00/100 M.N.)")>
    <InlineData(1234567.89, "(UN MILLON DOSCIENTOS TREINTA Y CUATRO MIL QUINIENTOS SESENTA Y SIETE PESOS 89/100 M.N.)")>
    <InlineData(21000015, "(VEINTE Y UN MILLONES QUINCE PESOS 00/100 M.N.)")>
    <InlineData(999.999, "(UN MIL PESOS 00/100 M.N.)")>
    Public Sub Pesos(importe As Double, texto As String)
        Assert.Equal(texto, EnLetra(importe))
    End Sub

    <Theory>
    <InlineData(1.05, "(UN DOLAR 05/100 USD)")>
    <InlineData(2000000, "(DOS MILLONES DE DOLARES 00/100 USD)")>
    Public Sub Dolares(importe As Double, texto As String)
        Assert.Equal(texto, EnLetra(importe, "D"))
    End Sub
End Class

Public Class RedondeoTests

    ''' <summary>
    ''' Halves go up toward positive infinity: 2.345 gives 2.35, but -2.345 gives -2.34. This is
    ''' neither banker's rounding nor rounding away from zero.
    ''' </summary>
    <Theory>
    <InlineData(2.345, 2, 2.35)>
    <InlineData(-2.345, 2, -2.34)>
    <InlineData(1.23456, 5, 1.23456)>
    Public Sub Redondeo(valor As Decimal, decimales As Integer, esperado As Decimal)
        ' CDec makes Redondeo's result a Decimal, so Assert.Equal compares it with the expected
        ' Decimal.
        Assert.Equal(esperado, CDec(New claseRedondeo().Redondeo(valor, decimales)))
    End Sub
End Class

Public Class TextToDataTableTests

    <Fact>
    Public Sub SinEncabezado_CadaLineaEsUnRenglon()
        ' With no header, the columns are named Column_1 and Column_2, and every line of
        ' usoCFDI.csv becomes one row. Row 1 keeps the comma of its description inside the second
        ' column.
        Dim tabla As DataTable = New _Default().Text_To_DataTable(Path.Combine(Navegador.CarpetaSitio, "Sierra", "usoCFDI.csv"), ","c, False)
        Assert.Equal({"Column_1", "Column_2"}, tabla.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal({"G02", "G02 Devoluciones, descuentos o bonificaciones"}, tabla.Rows(1).ItemArray)
        Assert.Equal(File.ReadAllLines(Path.Combine(Navegador.CarpetaSitio, "Sierra", "usoCFDI.csv")).Length, tabla.Rows.Count)
    End Sub

    <Fact>
    Public Sub ConEncabezado_LaPrimeraLineaNombraLasColumnas()
        Dim archivo As String = Path.GetTempFileName
        File.WriteAllText(archivo, "clave,descripcion" & vbLf & "601,601 General de Ley Personas Morales" & vbLf)
        ' With the header flag, the first line names the columns and does not become a row, so
        ' these two lines give one row.
        Dim tabla As DataTable = New _Default().Text_To_DataTable(archivo, ","c, True)
        Assert.Equal({"clave", "descripcion"}, tabla.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal({"601", "601 General de Ley Personas Morales"}, tabla.Rows.Cast(Of DataRow).Single.ItemArray)
    End Sub
End Class
