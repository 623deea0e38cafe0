<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Default.aspx as it runs (./run.sh test starts it with the stand-in back end and its datos.json).
''' </summary>
Public Class PaginaFacturacionTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets a fresh Navegador and a fresh
    ''' session cookie.
    ''' </summary>
    Private ReadOnly navegador As New Navegador

    <Fact>
    Public Sub AbrirPagina_MuestraLaEmpresaYLosCatalogosDelBackEnd()
        navegador.BuscarNotaYRfc("1003", "XEXX010101000")
        Assert.Equal("ABARROTES LA SIERRA SA DE CV", navegador.Texto("lblNomEmp"))
        ' Opciones marks the selected option with "*", so G03 is the default uso CFDI. The regimen
        ' list is compared with the marks removed.
        Assert.Equal({"G01", "*G03", "S01"}, navegador.Opciones("cmbUsoCfdi"))
        Assert.Equal({"601", "612", "626"}, navegador.Opciones("cmbRegimenFiscal").Select(Function(o) o.TrimStart("*"c)))
    End Sub

    <Fact>
    Public Sub AbrirPagina_SinUrlTxt_AvisaQueFaltaLaConfiguracion()
        Dim url As String = Path.Combine(Navegador.CarpetaSitio, "Sierra", "Url.txt")
        ' Url.txt is moved aside only while Abrir runs, and Finally puts it back even if the
        ' request throws. Parallelization is off for the assembly, so no other test runs without
        ' it.
        File.Move(url, url & ".aparte")
        Try
            navegador.Abrir()
        Finally
            File.Move(url & ".aparte", url)
        End Try
        Assert.Contains("alert('No existe archivo de configuracion...')", navegador.Html)
    End Sub

    <Fact>
    Public Sub BuscarNota_Abierta_MuestraImportesYPideElRfc()
        navegador.Abrir()
        navegador.Pulsar("SkuSearchButton", "txtSku", "1002")
        ' Ticket 1002 comes back with amounts to two decimals. The search then locks txtSku and
        ' enables txtRfc for the next step.
        Assert.Equal({"250.50", "40.08", "290.58"}, {navegador.Valor("txtSub"), navegador.Valor("txtIva"), navegador.Valor("txtTot")})
        Assert.True(navegador.Habilitado("txtRfc"))
        Assert.False(navegador.Habilitado("txtSku"))
    End Sub

    <Fact>
    Public Sub BuscarNota_Desconocida_MuestraElMensajeDelBackEnd()
        navegador.Abrir()
        navegador.Pulsar("SkuSearchButton", "txtSku", "9999")
        Assert.Equal("La nota 9999 no existe", navegador.Texto("lblMsg6"))
        ' Valor gives Nothing when the input is absent, so after an unknown ticket the RFC field
        ' is not shown at all.
        Assert.Null(navegador.Valor("txtRfc"))
    End Sub

    <Fact>
    Public Sub BuscarNota_YaFacturada_EnlazaSuZip()
        ' Invoices 1004 first, so that the search after it finds the ticket already invoiced and
        ' links its zip.
        navegador.Facturar("1004", "CAGM800101AB9")
        navegador.Abrir()
        navegador.Pulsar("SkuSearchButton", "txtSku", "1004")
        Assert.Equal("Nota ya facturada...", navegador.Texto("lblMsg6"))
        Assert.Matches("/Docs/A\d{8}_CAGM800101AB9\.zip$", navegador.Enlace("HyperLink_Archivo"))
        ' Requests the link with the same cookies, to show that the zip under /Docs is really
        ' served.
        Assert.Equal(HttpStatusCode.OK, navegador.Cliente.GetAsync(navegador.Enlace("HyperLink_Archivo")).Result.StatusCode)
    End Sub

    <Theory>
    <InlineData(0, "", "Sin conexion con el servidor, intente de nuevo")>
    <InlineData(502, "", "Busqueda 502 Bad Gateway")>
    <InlineData(502, "<html><body>Bad Gateway</body></html>", "Busqueda 502 Bad Gateway")>
    Public Sub BuscarNota_SinBackEndOErrorSinJson_LoDiceYDejaReintentar(estado As Integer, cuerpo As String, mensaje As String)
        navegador.Abrir()
        ' With estado 0 nothing listens, so the search cannot connect. A 502 with an empty or HTML
        ' body shows that the page reports the status without needing JSON. The search button must
        ' stay enabled so the customer can retry.
        BackEndDePrueba.Con(estado, cuerpo, Sub() navegador.Pulsar("SkuSearchButton", "txtSku", "1002"))
        Assert.Equal(mensaje, navegador.Texto("lblMsg6"))
        Assert.True(navegador.Habilitado("SkuSearchButton"))
    End Sub

    <Fact>
    Public Sub BuscarRfc_Conocido_LlenaElFormulario()
        ' The RFC is typed in lower case and comes back in upper case, with the stored name,
        ' postal code, e-mail and regimen 612 selected.
        navegador.BuscarNotaYRfc("1003", "cagm800101ab9")
        Assert.Equal("***  Modificar información  ***", navegador.Texto("lblMsg4"))
        Assert.Equal({"CAGM800101AB9", "MARIA CASTRO GARCIA", "64000", "maria@example.com"},
                     {navegador.Valor("txtRfc"), navegador.Valor("txtNom"), navegador.Valor("txtCp"), navegador.Valor("txtEma")})
        Assert.Contains("*612", navegador.Opciones("cmbRegimenFiscal"))
        Assert.False(navegador.Habilitado("txtRfc"))
    End Sub

    <Fact>
    Public Sub BuscarRfc_Nuevo_EsAltaConPaisMexico()
        ' An unknown RFC opens a blank form for a new customer, with only txtPai filled in, as
        ' MEXICO.
        navegador.BuscarNotaYRfc("1003", "NUEV900101AAA")
        Assert.Equal("***  Nueva Alta  ***", navegador.Texto("lblMsg4"))
        Assert.Equal({"", "MEXICO"}, {navegador.Valor("txtNom"), navegador.Valor("txtPai")})
    End Sub

    <Fact>
    Public Sub BuscarRfc_ErrorSinJson_MuestraElEstado()
        navegador.Abrir()
        navegador.Pulsar("SkuSearchButton", "txtSku", "1003")
        ' Only the RFC search meets the failing back end; the ticket search before it used the
        ' real one. The status is shown in lblMsg4 and the button stays enabled.
        BackEndDePrueba.Con(502, "<html><body>Bad Gateway</body></html>", Sub() navegador.Pulsar("RfcSearchButton", "txtRfc", "CAGM800101AB9"))
        Assert.Equal("Busqueda 502 Bad Gateway", navegador.Texto("lblMsg4"))
        Assert.True(navegador.Habilitado("RfcSearchButton"))
    End Sub

    <Theory>
    <InlineData("ABC010101")>
    <InlineData("ABC0101011AB")>
    Public Sub BuscarRfc_CortoOQueTerminaEnLetraDistintaDeA_SeRechaza(rfc As String)
        ' lblMsg4, which an RFC search fills, stays absent, so these RFCs are turned away before
        ' the back end is asked.
        navegador.BuscarNotaYRfc("1003", rfc)
        Assert.Equal("RFC no válido", navegador.Texto("lblMsg8"))
        Assert.Null(navegador.Texto("lblMsg4"))
    End Sub

    <Fact>
    Public Sub Facturar_GuardaElClienteYEnlazaElZipConPdfYXml()
        ' A file of another customer's invoice, in the folder where the site writes the PDF and XML.
        Dim ajeno As String = Navegador.CarpetaSitio.Substring(0, 2) & "/SierraDocs/Web/TEMP/A00000001_AJENO.xml"
        ' A file for another customer sits in the TEMP folder, so the zip check below proves that
        ' only this invoice's PDF and XML are packed.
        File.WriteAllText(ajeno, "<otro/>")
        navegador.Facturar("1001", "FACT850505AB1", "txtNom", "Ferreteria el Clavo", "txtCp", "64100",
                           "txtEma", "Compras@Clavo.mx", "cmbUsoCfdi", "G01", "cmbRegimenFiscal", "626")
        Assert.Matches("^Factura A\d{8} generada$", navegador.Texto("lblMsg"))
        Dim enlace As String = navegador.Enlace("HyperLink_Pdf")
        Assert.Matches("^http://127\.0\.0\.1:8090/Docs/A\d{8}_FACT850505AB1\.zip$", enlace)
        Using zip As New ZipArchive(navegador.Cliente.GetStreamAsync(enlace).Result)
            Dim nombre As String = Path.GetFileNameWithoutExtension(enlace)
            ' Entries are sorted by length and then by name to get a fixed order. .pdf and .xml
            ' have the same length, so the name decides.
            Assert.Equal({nombre & ".pdf", nombre & ".xml"}, zip.Entries.Select(Function(e) e.Name).OrderBy(Function(n) n.Length).ThenBy(Function(n) n))
            Dim xml As String = New StreamReader(zip.GetEntry(nombre & ".xml").Open).ReadToEnd
            ' The name typed as "Ferreteria el Clavo" appears upper-cased in the XML, next to the
            ' chosen uso CFDI and regimen.
            Assert.Contains("Rfc=""FACT850505AB1"" Nombre=""FERRETERIA EL CLAVO"" DomicilioFiscalReceptor=""64100"" RegimenFiscalReceptor=""626"" UsoCFDI=""G01""", xml)
            Assert.Contains("Total=""1160.00""", xml)
            Assert.StartsWith("%PDF-", New StreamReader(zip.GetEntry(nombre & ".pdf").Open).ReadLine)
        End Using

        ' Searching the same RFC again reads back what the invoice stored: the name in upper case
        ' and the e-mail in lower case.
        navegador.BuscarNotaYRfc("1003", "FACT850505AB1")
        Assert.Equal({"FERRETERIA EL CLAVO", "compras@clavo.mx"}, {navegador.Valor("txtNom"), navegador.Valor("txtEma")})
        File.Delete(ajeno)
    End Sub

    <Fact>
    Public Sub Facturar_ClienteSinNombre_MuestraElRechazoDelBackEnd()
        ' With no name given, the back end answers 400. The page shows the status and msg, keeps
        ' btnFac enabled and gives no PDF link.
        navegador.Facturar("1003", "SNOM850505AB1")
        Assert.Equal("Error al grabar rfc 400 Falta el nombre del cliente", navegador.Texto("lblMsg4"))
        Assert.True(navegador.Habilitado("btnFac"))
        Assert.Null(navegador.Enlace("HyperLink_Pdf"))
    End Sub

    <Theory>
    <InlineData(0, "", "Error al grabar rfc")>
    <InlineData(200, "{""count"":0}", "Error al grabar rfc")>
    <InlineData(502, "<html><body>Bad Gateway</body></html>", "Error al grabar rfc 502 Bad Gateway")>
    Public Sub Facturar_ClienteNoGuardado_LoDiceYDejaReintentar(estado As Integer, cuerpo As String, mensaje As String)
        navegador.BuscarNotaYRfc("1003", "CAGM800101AB9")
        ' Saving the customer fails in three ways: no back end, a 200 with count 0, and a 502 with
        ' HTML. Only the 502 adds a status to the message.
        BackEndDePrueba.Con(estado, cuerpo, Sub() navegador.Pulsar("btnFac"))
        Assert.Equal(mensaje, navegador.Texto("lblMsg4"))
        Assert.True(navegador.Habilitado("btnFac"))
    End Sub

    <Fact>
    Public Sub OtroRfcYCancelar_LimpianSuParteDelFormulario()
        navegador.BuscarNotaYRfc("1003", "CAGM800101AB9")
        ' btnReg clears only the RFC part: txtRfc empties and unlocks, the customer fields
        ' disappear, and the ticket total stays. btnCanc then clears the ticket too.
        navegador.Pulsar("btnReg")
        Assert.Equal("", navegador.Valor("txtRfc"))
        Assert.True(navegador.Habilitado("txtRfc"))
        Assert.Null(navegador.Valor("txtNom"))
        Assert.Equal("100.00", navegador.Valor("txtTot"))
        navegador.Pulsar("btnCanc")
        Assert.Equal("", navegador.Valor("txtSku"))
        Assert.True(navegador.Habilitado("txtSku"))
        Assert.Null(navegador.Valor("txtTot"))
        Assert.Null(navegador.Valor("txtRfc"))
    End Sub
End Class
