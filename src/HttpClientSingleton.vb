Imports FacturacionWeb.Models.Sierra

''' <summary>
''' One HttpClient for the whole site, made on first use from what Leer_Url read: the back end's
''' address with the trailing "/" that Leer_Url trims off, and the apikey sent with every request.
''' </summary>
Public NotInheritable Class HttpClientSingleton
    Private Shared ReadOnly cliente As New Lazy(Of HttpClient)(
        Function()
            Dim nuevo As New HttpClient With {.BaseAddress = New Uri(backendServer & "/")}
            nuevo.DefaultRequestHeaders.Add("apikey", backendApiKey)
            Return nuevo
        End Function)

    Public Shared ReadOnly Property Instance As HttpClient
        Get
            Return cliente.Value
        End Get
    End Property
End Class
