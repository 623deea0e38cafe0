''' <summary>
''' Opens the running site as a browser would: keeps the session cookie, posts a page back with
''' its hidden fields, the enabled inputs, the selected options and the button that was pressed.
''' </summary>
Friend Class Navegador
    Public Const Sitio As String = "http://127.0.0.1:8090/"
    Public Shared ReadOnly CarpetaSitio As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../src"))

    Public ReadOnly Cliente As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer})
    Public Html As String

    Public Sub New()
        Cliente.DefaultRequestHeaders.UserAgent.ParseAdd("Mozilla/5.0 (X11; Linux x86_64) Chrome/120.0")
    End Sub

    Public Sub Abrir()
        Html = Cliente.GetStringAsync(Sitio & "Default.aspx").Result
    End Sub

    Public Sub Pulsar(boton As String, ParamArray campos As String())
        Dim datos As New Dictionary(Of String, String)
        For Each entrada As Match In Regex.Matches(Html, "<input [^>]*>")
            Dim tipo As String = Atributo(entrada.Value, "type")
            If entrada.Value.Contains("disabled=") OrElse tipo = "submit" Then Continue For
            datos(Atributo(entrada.Value, "name")) = If(Atributo(entrada.Value, "value"), "")
        Next
        For Each lista As Match In Regex.Matches(Html, "<select name=""(\w+)""(?![^>]*disabled)[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim opcion As Match = Regex.Match(lista.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not opcion.Success Then opcion = Regex.Match(lista.Groups(2).Value, "<option value=""([^""]*)""")
            datos(lista.Groups(1).Value) = WebUtility.HtmlDecode(opcion.Groups(1).Value)
        Next
        For i As Integer = 0 To campos.Length - 1 Step 2
            datos(campos(i)) = campos(i + 1)
        Next
        datos(boton) = "x"
        Dim respuesta As HttpResponseMessage = Cliente.PostAsync(Sitio & "Default.aspx", New FormUrlEncodedContent(datos)).Result
        Html = respuesta.Content.ReadAsStringAsync().Result
        Assert.True(respuesta.IsSuccessStatusCode, Html)
    End Sub

    ''' <summary>The text of a label, or Nothing when the page does not show it.</summary>
    Public Function Texto(id As String) As String
        Dim etiqueta As Match = Regex.Match(Html, "<span id=""" & id & """[^>]*>(.*?)</span>", RegexOptions.Singleline)
        Return If(etiqueta.Success, WebUtility.HtmlDecode(etiqueta.Groups(1).Value), Nothing)
    End Function

    ''' <summary>The value of an input, "" when it has none, Nothing when the page does not show it.</summary>
    Public Function Valor(id As String) As String
        Dim entrada As Match = Regex.Match(Html, "<input [^>]*id=""" & id & """[^>]*>")
        Return If(entrada.Success, If(Atributo(entrada.Value, "value"), ""), Nothing)
    End Function

    Public Function Habilitado(id As String) As Boolean
        Return Not Regex.Match(Html, "<(input|select) [^>]*id=""" & id & """[^>]*>").Value.Contains("disabled=")
    End Function

    Public Function Opciones(id As String) As String()
        Dim lista As String = Regex.Match(Html, "<select [^>]*id=""" & id & """[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        Return Regex.Matches(lista, "<option (selected=""selected"" )?value=""([^""]*)""").Cast(Of Match).
            Select(Function(o) If(o.Groups(1).Success, "*", "") & o.Groups(2).Value).ToArray
    End Function

    Public Function Enlace(id As String) As String
        Return WebUtility.HtmlDecode(Atributo(Regex.Match(Html, "<a id=""" & id & """[^>]*>").Value, "href"))
    End Function

    Private Shared Function Atributo(etiqueta As String, nombre As String) As String
        Dim valor As Match = Regex.Match(etiqueta, " " & nombre & "=""([^""]*)""")
        Return If(valor.Success, WebUtility.HtmlDecode(valor.Groups(1).Value), Nothing)
    End Function

    ''' <summary>Opens the page, looks the ticket up, then the RFC, as a customer does it.</summary>
    Public Sub BuscarNotaYRfc(nota As String, rfc As String)
        Abrir()
        Pulsar("SkuSearchButton", "txtSku", nota)
        Pulsar("RfcSearchButton", "txtRfc", rfc)
    End Sub

    ''' <summary>Ticket, then RFC, then the customer's data and Facturar.</summary>
    Public Sub Facturar(nota As String, rfc As String, ParamArray campos As String())
        BuscarNotaYRfc(nota, rfc)
        Pulsar("btnFac", campos)
    End Sub
End Class
