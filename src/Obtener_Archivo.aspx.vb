' Serves a file from the site's Docs folder as a download. The name from the Archivo_Nombre query
' value is joined to that folder and resolved to a full path. Only a path still inside the folder
' is read whole into memory and written out as a PDF attachment; any other path gets a 404. An
' empty or missing name skips all of this.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Obtener_Archivo
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strNombreArchivo As String = Request.QueryString("Archivo_Nombre")

        If strNombreArchivo <> "" Then
            Dim strCarpeta As String = IO.Path.GetFullPath(Server.MapPath("Docs"))
            ' The trailing separator stops the prefix test below from accepting a sibling folder
            ' whose name merely begins with Docs.
            If Not strCarpeta.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then
                strCarpeta = strCarpeta + IO.Path.DirectorySeparatorChar
            End If
            ' GetFullPath collapses ".." segments, so the prefix check sees the real target rather
            ' than the raw text.
            strNombreArchivo = IO.Path.GetFullPath(strCarpeta + strNombreArchivo)

            If Not strNombreArchivo.StartsWith(strCarpeta, System.StringComparison.OrdinalIgnoreCase) Then
                Response.StatusCode = 404
                Response.End()
                Return
            End If

            Dim fs As New IO.FileStream(strNombreArchivo, IO.FileMode.Open, IO.FileAccess.Read)
            Dim br As New IO.BinaryReader(fs)
            Dim arrBytes As Byte() = br.ReadBytes(fs.Length)
            fs.Close()

            Response.AddHeader("Content-type", "application/pdf")
            Response.AddHeader("Content-Disposition", "attachment; filename=" + IO.Path.GetFileName(strNombreArchivo))
            Response.BinaryWrite(arrBytes)
            Response.Flush()

            Response.End()
        End If

    End Sub

End Class
