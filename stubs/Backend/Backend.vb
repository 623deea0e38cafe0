' Stand-in for the invoicing back end (the apiserver of Sierra/Url.txt), which can't be had here.
' Written from the site's own calls only: GET cfdidata, GET rfcticket/{nota}, GET rfcclientes/{rfc},
' PUT rfcclientes/{rfc} and POST rfcfacturar. Company, catalogs, tickets and known customers come
' from a data file; the customers it is sent and the invoices it makes are kept while it runs.
' Usage: mono Backend.exe <Sierra/Url.txt> <datos.json>
Imports <xmlns:cfdi="http://www.sat.gob.mx/cfd/4">

Module Backend
    Private datos As JObject
    Private apikey As String
    Private ReadOnly clientes As New Dictionary(Of String, JObject)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly facturas As New Dictionary(Of String, JObject)

    Sub Main(args As String())
        Dim servidor As String = Nothing
        For Each linea As String In File.ReadLines(args(0))
            If linea.ToLower.StartsWith("apiserver") Then servidor = linea.Split("="c)(1).Trim.TrimEnd("/"c) & "/"
            If linea.ToLower.StartsWith("apikey") Then apikey = linea.Split("="c)(1).Trim
        Next
        datos = JObject.Parse(File.ReadAllText(args(1)))
        For Each cliente As JObject In datos("clientes")
            clientes(cliente("rfc")) = cliente
        Next

        Dim listener As New HttpListener
        listener.Prefixes.Add(servidor)
        listener.Start()
        Console.WriteLine("Back end en " & servidor)
        Dim ruta As String = New Uri(servidor).AbsolutePath
        While True
            Dim contexto As HttpListenerContext = listener.GetContext()
            Try
                Atender(contexto, contexto.Request.Url.AbsolutePath.Substring(ruta.Length).Split("/"c))
            Catch ex As Exception
                Responder(contexto, 500, New With {.msg = ex.Message})
            End Try
        End While
    End Sub

    Private Sub Atender(contexto As HttpListenerContext, partes As String())
        If contexto.Request.Headers("apikey") <> apikey Then
            Responder(contexto, 401, New With {.status = False, .msg = "apikey no valida"})
            Return
        End If
        Dim cuerpo As JObject = Nothing
        If contexto.Request.HasEntityBody Then
            cuerpo = JObject.Parse(New StreamReader(contexto.Request.InputStream, Encoding.UTF8).ReadToEnd())
        End If
        Select Case contexto.Request.HttpMethod & " " & partes(0)
            Case "GET cfdidata"
                Responder(contexto, 200, New With {.nombre = datos("nombre"), .defaultUsoCfdi = datos("defaultUsoCfdi"),
                                                   .usosCfdi = datos("usosCfdi"), .regimenFiscales = datos("regimenFiscales")})
            Case "GET rfcticket"
                Dim nota As JToken = BuscarNota(partes(1))
                If nota Is Nothing Then
                    Responder(contexto, 404, New With {.status = False, .msg = "La nota " & partes(1) & " no existe"})
                ElseIf facturas.ContainsKey(nota("nota")) Then
                    Responder(contexto, 200, New With {.status = True, .factura = True, .nota = nota("nota"), .datosFactura = facturas(nota("nota"))})
                Else
                    Responder(contexto, 200, New With {.status = True, .factura = False, .nota = nota("nota"),
                                                       .subtotal = nota("subtotal"), .iva = nota("iva"), .total = nota("total")})
                End If
            Case "GET rfcclientes"
                If clientes.ContainsKey(partes(1)) Then
                    Responder(contexto, 200, New With {.count = 1, .clients = {clientes(partes(1))}})
                Else
                    Responder(contexto, 404, New With {.count = 0, .msg = "El cliente " & partes(1) & " no existe"})
                End If
            Case "PUT rfcclientes"
                If String.IsNullOrWhiteSpace(cuerpo.Value(Of String)("nombre")) Then
                    Responder(contexto, 400, New With {.count = 0, .msg = "Falta el nombre del cliente"})
                Else
                    cuerpo("rfc") = partes(1).ToUpper
                    clientes(partes(1)) = cuerpo
                    Responder(contexto, 200, New With {.count = 1, .msg = "Cliente guardado", .clients = {cuerpo}})
                End If
            Case "POST rfcfacturar"
                Facturar(contexto, cuerpo)
            Case Else
                Responder(contexto, 404, New With {.msg = "No existe " & contexto.Request.Url.AbsolutePath})
        End Select
    End Sub

    Private Function Importe(valor As JToken) As String
        Return CDec(valor).ToString("F2", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function BuscarNota(nota As String) As JToken
        Return datos("notas").FirstOrDefault(Function(n) n.Value(Of String)("nota") = nota)
    End Function

    Private Sub Facturar(contexto As HttpListenerContext, solicitud As JObject)
        Dim nota As JToken = BuscarNota(solicitud.Value(Of String)("nota"))
        Dim rfc As String = solicitud.Value(Of String)("rfc")
        If nota Is Nothing Then
            Responder(contexto, 404, New With {.msg = "La nota " & solicitud("nota").ToString & " no existe"})
        ElseIf facturas.ContainsKey(nota("nota")) Then
            Responder(contexto, 409, New With {.msg = "La nota " & nota("nota").ToString & " ya fue facturada"})
        ElseIf rfc Is Nothing OrElse Not clientes.ContainsKey(rfc) Then
            Responder(contexto, 404, New With {.msg = "El cliente " & rfc & " no existe"})
        Else
            Dim cliente As JObject = clientes(rfc)
            Dim folio As Integer = CInt(datos("folio")) + 1
            datos("folio") = folio
            Dim serie As String = datos("serie")
            Dim factura As String = serie & folio.ToString.PadLeft(8, "0"c)
            Dim regimen As String = cliente("regimenFiscal")?("c_RegimenFiscal")
            ' The comprobante has no Sello, NoCertificado or Certificado attributes and no
            ' TimbreFiscalDigital complement, all of which a stamped CFDI 4.0 carries, so the XML
            ' this stub returns is only shaped like an invoice.
            Dim xml As XDocument =
                <?xml version="1.0" encoding="utf-8"?>
                <cfdi:Comprobante Version="4.0" Serie=<%= serie %> Folio=<%= folio %> Fecha=<%= Date.Now.ToString("s") %>
                    SubTotal=<%= Importe(nota("subtotal")) %> Moneda="MXN" Total=<%= Importe(nota("total")) %> TipoDeComprobante="I"
                    Exportacion="01" LugarExpedicion=<%= datos("lugarExpedicion") %>>
                    <cfdi:Emisor Rfc=<%= datos("rfc") %> Nombre=<%= datos("nombre") %> RegimenFiscal=<%= datos("regimenFiscal") %>/>
                    <cfdi:Receptor Rfc=<%= rfc %> Nombre=<%= cliente("nombre") %> DomicilioFiscalReceptor=<%= cliente("codigoPostal") %>
                        RegimenFiscalReceptor=<%= regimen %> UsoCFDI=<%= solicitud("usoCFDI") %>/>
                    <cfdi:Conceptos>
                        <cfdi:Concepto ClaveProdServ="01010101" Cantidad="1" ClaveUnidad="ACT" Descripcion=<%= "Venta nota " & nota("nota").ToString %>
                            ValorUnitario=<%= Importe(nota("subtotal")) %> Importe=<%= Importe(nota("subtotal")) %> ObjetoImp="02"/>
                    </cfdi:Conceptos>
                    <cfdi:Impuestos TotalImpuestosTrasladados=<%= Importe(nota("iva")) %>/>
                </cfdi:Comprobante>
            Dim pdf As Byte() = PdfDeUnaPagina({"FACTURA " & factura, datos("nombre").ToString & "  RFC " & datos("rfc").ToString,
                "Cliente: " & cliente("nombre").ToString & "  RFC " & rfc, "Regimen fiscal: " & regimen & "  Uso CFDI: " & solicitud("usoCFDI").ToString,
                "Nota: " & nota("nota").ToString, "Subtotal: " & Importe(nota("subtotal")), "IVA: " & Importe(nota("iva")), "Total: " & Importe(nota("total"))})
            Dim respuesta As JObject = JObject.FromObject(New With {.msg = "Factura " & factura & " generada", .fileName = factura & "_" & rfc,
                .serie = serie, .folio = folio, .pdfFile64 = Convert.ToBase64String(pdf),
                .xmlFile64 = Convert.ToBase64String(Encoding.UTF8.GetBytes(xml.Declaration.ToString & vbLf & xml.ToString))})
            facturas(nota("nota")) = respuesta
            Responder(contexto, 200, respuesta)
        End If
    End Sub

    ''' <summary>
    ''' A one-page PDF, Helvetica, one line of text for each string.
    ''' </summary>
    Private Function PdfDeUnaPagina(lineas As String()) As Byte()
        Dim texto As New StringBuilder("BT /F1 12 Tf 50 780 Td 18 TL")
        For Each linea As String In lineas
            texto.Append(" (" & linea.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)") & ") '")
        Next
        texto.Append(" ET")
        Dim objetos As String() = {"<< /Type /Catalog /Pages 2 0 R >>", "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
            "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Resources << /Font << /F1 4 0 R >> >> /Contents 5 0 R >>",
            "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>",
            "<< /Length " & texto.Length & " >>" & vbLf & "stream" & vbLf & texto.ToString & vbLf & "endstream"}
        Dim pdf As New StringBuilder("%PDF-1.4" & vbLf)
        Dim posiciones As New List(Of Integer)
        For i As Integer = 0 To objetos.Length - 1
            posiciones.Add(pdf.Length)
            pdf.Append(i + 1 & " 0 obj" & vbLf & objetos(i) & vbLf & "endobj" & vbLf)
        Next
        Dim inicioXref As Integer = pdf.Length
        pdf.Append("xref" & vbLf & "0 " & objetos.Length + 1 & vbLf & "0000000000 65535 f " & vbLf)
        For Each posicion As Integer In posiciones
            pdf.Append(posicion.ToString("D10") & " 00000 n " & vbLf)
        Next
        pdf.Append("trailer << /Size " & objetos.Length + 1 & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & inicioXref & vbLf & "%%EOF" & vbLf)
        Return Encoding.GetEncoding(1252).GetBytes(pdf.ToString)
    End Function

    Private Sub Responder(contexto As HttpListenerContext, codigo As Integer, respuesta As Object)
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(respuesta))
        contexto.Response.StatusCode = codigo
        If codigo >= 400 Then contexto.Response.StatusDescription = JObject.FromObject(respuesta).Value(Of String)("msg")
        contexto.Response.ContentType = "application/json; charset=utf-8"
        contexto.Response.OutputStream.Write(bytes, 0, bytes.Length)
        contexto.Response.Close()
    End Sub
End Module
