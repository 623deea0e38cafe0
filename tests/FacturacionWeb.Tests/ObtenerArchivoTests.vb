''' <summary>
''' Calls Obtener_Archivo.aspx on the running site. A name in the Docs folder comes back as an
''' attachment with its contents. A name that leaves Docs gives 404, including a sibling folder
''' whose name only starts with Docs. With no name, the page itself is shown.
''' </summary>
Public Class ObtenerArchivoTests
    Private ReadOnly cliente As New HttpClient

    Private Function Obtener(consulta As String) As HttpResponseMessage
        Return cliente.GetAsync(Navegador.Sitio & "Obtener_Archivo.aspx" & consulta).Result
    End Function

    <Fact>
    Public Sub ArchivoDeDocs_SeEnviaComoAdjunto()
        ' The file is written into the site's own Docs folder before it is requested.
        File.WriteAllText(Path.Combine(Navegador.CarpetaSitio, "Docs", "prueba.zip"), "contenido")
        Dim respuesta As HttpResponseMessage = Obtener("?Archivo_Nombre=prueba.zip")
        Assert.Equal("attachment; filename=prueba.zip", respuesta.Content.Headers.GetValues("Content-Disposition").Single)
        Assert.Equal("contenido", respuesta.Content.ReadAsStringAsync().Result)
    End Sub

    <Fact>
    Public Sub NombreFueraDeDocs_Da404()
        Assert.Equal(HttpStatusCode.NotFound, Obtener("?Archivo_Nombre=../Web.config").StatusCode)
        Assert.Equal(HttpStatusCode.NotFound, Obtener("?Archivo_Nombre=../Docs2/x.zip").StatusCode)
    End Sub

    <Fact>
    Public Sub SinNombre_MuestraLaPagina()
        Dim respuesta As HttpResponseMessage = Obtener("")
        Assert.Equal(HttpStatusCode.OK, respuesta.StatusCode)
        Assert.Contains("id=""form1""", respuesta.Content.ReadAsStringAsync().Result)
    End Sub
End Class
