Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Newtonsoft.Json

Imports FacturacionWeb.Models.Data
Imports FacturacionWeb.Models.Request
Imports FacturacionWeb.Models.Response
Imports FacturacionWeb.Models.Sierra

Imports Newtonsoft.Json.Converters

Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Threading
Imports System.Linq

''' <summary>
''' Web Forms page that walks a visitor through three steps kept in Session: find a sale note by
''' ticket (btnSku_Click), find or register the buyer's RFC (btnRFC_Click), then save the buyer and
''' request the invoice (btnFact_Click). Every back-end call goes through
''' HttpClientSingleton.Instance with a relative path. Finished invoices are offered as a zip in the
''' Docs folder, built by GetPdfXml. Session keys rfc, email, ticket, usocfdi and filename carry
''' data between postbacks, and each step clears the keys it is about to refill.
''' </summary>
Public Class _Default
    Inherits Page

    ''' <summary>
    ''' JSON numbers with a fractional part come back as Decimal instead of Double wherever the
    ''' target type leaves the numeric type open. Used for the back end's replies in Page_Load and
    ''' Leer_Json.
    ''' </summary>
    Private ReadOnly JSONDecimalSettings = New JsonSerializerSettings With {
    .FloatParseHandling = FloatParseHandling.Decimal
                                       }

    ''' <summary>
    ''' Decodes the Base64 PDF and XML of an invoice into the session's temp folder, packs that
    ''' folder into Docs\&lt;filename&gt;.zip with spaces turned into underscores, then removes the
    ''' temp copies. errFiles counts failed writes. The zip is attempted only while fewer than two
    ''' writes failed, and a failed zip forces errFiles to 2. Example: the PDF write fails and the
    ''' XML write succeeds, so errFiles is 1, the zip holds only the XML and its name is returned.
    ''' An empty Base64 string is skipped without counting as a failure; factura only feeds the log.
    ''' </summary>
    Private Function GetPdfXml(ByVal pdf64 As String, xml64 As String, filename As String, factura As String) As String
        Try
            Dim bytes As Byte() = Nothing
            Dim xmlBytes As Byte() = Nothing
            ' Only the zip name gets underscores; the temp PDF and XML keep the file name exactly
            ' as the back end sent it.
            Dim sTmpFileName As String = filename.Replace(" ", "_")
            Dim errFiles As Integer = 0
            If Not String.IsNullOrEmpty(pdf64) Then
                Try
                    ' If decoding fails, bytes stays Nothing, so the write below throws and the
                    ' failure is counted there rather than here.
                    bytes = Convert.FromBase64String(pdf64)
                Catch ex1 As Exception
                    WriteLog("pdfFile64 - " & ex1.Message, "ERROR")
                End Try

                Try
                    If File.Exists(Session("templocalpath") & "\" & filename & ".pdf") Then
                        File.Delete(Session("templocalpath") & "\" & filename & ".pdf")
                    End If
                    File.WriteAllBytes(Session("templocalpath") & "\" & filename & ".pdf", bytes)
                Catch ex2 As Exception
                    WriteLog("Write PDF - " & ex2.Message, "ERROR")
                    errFiles = errFiles + 1
                End Try
            End If

            If Not String.IsNullOrEmpty(xml64) Then
                Try
                    ' Same rule as the PDF: a bad Base64 string leaves xmlBytes as Nothing and the
                    ' failure is counted by the write.
                    xmlBytes = Convert.FromBase64String(xml64)
                Catch ex3 As Exception
                    WriteLog("xmlFile64 - " & ex3.Message, "ERROR")
                End Try

                Try
                    If File.Exists(Session("templocalpath") & "\" & filename & ".xml") Then
                        File.Delete(Session("templocalpath") & "\" & filename & ".xml")
                    End If
                    File.WriteAllBytes(Session("templocalpath") & "\" & filename & ".xml", xmlBytes)
                Catch ex4 As Exception
                    WriteLog("Write XML - " & ex4.Message, "ERROR")
                    errFiles = errFiles + 1
                End Try
            End If

            ' An older zip with the same name is removed first so the new archive holds only the
            ' files of this request.
            Try
                If File.Exists(Server.MapPath("Docs") & "\" & sTmpFileName & ".zip") Then
                    File.Delete(Server.MapPath("Docs") & "\" & sTmpFileName & ".zip")
                End If
            Catch ex9 As Exception
                WriteLog("Borrar ZIP - " & sTmpFileName & ".Zip -- " & ex9.Message, "ERROR")
            End Try

            ' The wildcard takes every file in the session's temp folder, not just the two written
            ' above, so anything else left there also ends up in the zip.
            If errFiles < 2 AndAlso Not ZipFiles(Server.MapPath("Docs") & "\" & sTmpFileName & ".zip", Session("templocalpath") & "\*") Then
                errFiles = 2
            End If

            ' The temp copies are removed whether or not the zip worked; a failed delete is only
            ' logged.
            Try
                If File.Exists(Session("templocalpath") & "\" & filename & ".pdf") Then
                    File.Delete(Session("templocalpath") & "\" & filename & ".pdf")
                End If
            Catch ex7 As Exception
                WriteLog("Borrar PDF - " & ex7.Message, "ERROR")
            End Try

            Try
                If File.Exists(Session("templocalpath") & "\" & filename & ".xml") Then
                    File.Delete(Session("templocalpath") & "\" & filename & ".xml")
                End If
            Catch ex8 As Exception
                WriteLog("Borrar XML - " & ex8.Message, "ERROR")
            End Try

            ' The result is a file name relative to Docs, or an empty string, which callers use to
            ' keep the download link hidden.
            GetPdfXml = If(errFiles < 2, sTmpFileName & ".zip", String.Empty)
        Catch ex As Exception
            WriteLog("ERROR GetPdfXml " & factura, "ERROR")
            GoTo Salida
        End Try
        ' Leaves before the Salida label so the result set above is not overwritten with an empty
        ' string.
        Exit Function
Salida:
        GetPdfXml = String.Empty
    End Function

    ''' <summary>
    ''' Appends one line per call to the daily file FactWeb_yyyyMMdd.log under mStrLogpath, opening
    ''' and closing the file each time. The line holds a timestamp with four fractional digits, the
    ''' type, the upper-cased session ID and the browser name left-padded to 10 characters. Then
    ''' come the "T:", "RFC:" and "F:" tags, each present only when its Session key is non-empty.
    ''' The default " INFO" has a leading space so it is as wide as "ERROR". Any exception, such as
    ''' a missing log folder, is swallowed so logging cannot interrupt a request.
    ''' </summary>
    Protected Sub WriteLog(ByVal str As String, Optional type As String = " INFO")
        Try
            Dim sdateNow As String = Date.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff")
            Dim guid As String = String.Empty
            Dim ticket As String = String.Empty
            Dim rfc As String = String.Empty
            Dim fact As String = String.Empty
            If Not String.IsNullOrEmpty(Session("guid")) Then
                guid = CType(Session("guid"), String)
            End If
            If Not String.IsNullOrEmpty(Session("ticket")) Then
                ticket = "T: " & Session("ticket") & " "
            End If
            If Not String.IsNullOrEmpty(Session("rfc")) Then
                rfc = "RFC: " & Session("rfc") & " "
            End If
            If Not String.IsNullOrEmpty(Session("fact")) Then
                fact = "F: " & Session("fact") & " "
            End If
            ' The second argument True opens the file for appending, so every call in a day adds
            ' to the same file.
            Dim objWriter As New IO.StreamWriter(mStrLogpath & "\FactWeb_" & Date.Now.ToString("yyyyMMdd") & ".log", True)
            objWriter.WriteLine(sdateNow & " " & type & " SessionID: " & Session.Contents.SessionID.ToUpper & " " & Request.Browser.Browser.PadLeft(10, " ") & " //>> " & ticket & rfc & fact & str)
            objWriter.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shows or hides the subtotal, IVA and total of the found note together with their captions.
    ''' </summary>
    Private Sub ActivarInactivar_Sku(bolvalor As Boolean)
        'Subtotal,IVA,Total
        lblSub.Visible = bolvalor
        lblIva.Visible = bolvalor
        lblTot.Visible = bolvalor
        txtSub.Visible = bolvalor
        txtIva.Visible = bolvalor
        txtTot.Visible = bolvalor
    End Sub

    ''' <summary>
    ''' Returns the ticket step to its starting state. The ticket and amounts are emptied and the
    ''' inputs re-enabled. The search controls are shown, while the ticket-step message lblMsg6 and
    ''' both download links are hidden.
    ''' </summary>
    Private Sub Inicializar_CamposSku()

        txtSku.Text = "" '/* sin cargar factura */
        txtSub.Text = ""
        txtIva.Text = ""
        txtTot.Text = ""
        txtSku.Enabled = True
        SkuSearchButton.Enabled = True
        txtSub.Enabled = True
        txtIva.Enabled = True
        txtTot.Enabled = True
        SkuSearchButton.Visible = True
        imgSku.Visible = True
        SkuStatusImage.Visible = True
        lblMsg7.Visible = True
        imgCodBar.Visible = True
        lblSku2.Visible = True
        lblMsg6.Visible = False
        HyperLink_Archivo.Visible = False 'Actualizado
        HyperLink_Pdf.Visible = False 'Imprimir


    End Sub

    ''' <summary>
    ''' Clears every customer text box and hides lblMsg8, the RFC format warning raised by
    ''' btnRFC_Click. The selections in the two dropdowns are left as they are.
    ''' </summary>
    Private Sub Inicializar_CamposRfc()
        txtRfc.Text = ""
        txtNom.Text = ""
        txtDom.Text = ""
        txtNum.Text = ""
        txtCol.Text = ""
        txtCiu.Text = ""
        txtCp.Text = ""
        txtEdo.Text = ""
        txtMun.Text = ""
        txtPai.Text = ""
        txtEma.Text = ""
        lblMsg8.Visible = False
    End Sub

    ''' <summary>
    ''' Hides the per-field error labels plus lblMsg2 and lblMsg4, which the RFC, save and invoice
    ''' steps use for their messages.
    ''' </summary>
    Private Sub Inicializar_Mensajes()
        lblNomErr.Visible = False
        lblDomErr.Visible = False
        lblNumErr.Visible = False
        lblColErr.Visible = False
        lblCiuErr.Visible = False
        lblCpErr.Visible = False
        lblEdoErr.Visible = False
        lblMunErr.Visible = False
        lblPaiErr.Visible = False
        lblEmaErr.Visible = False
        lblMsg2.Visible = False
        lblMsg4.Visible = False
    End Sub

    ''' <summary>
    ''' Shows or hides the whole customer block at once, including the invoice and re-register
    ''' buttons. btnFac.Enabled follows the same flag, so hiding the block also disables invoicing.
    ''' </summary>
    Private Sub ActivarInactivar_Rfc(bolvalor As Boolean)
        lblRfc.Visible = bolvalor
        lblNom.Visible = bolvalor
        lblDom.Visible = bolvalor
        lblNum.Visible = bolvalor
        lblCol.Visible = bolvalor
        lblCiu.Visible = bolvalor
        lblCp.Visible = bolvalor
        lblEdo.Visible = bolvalor
        lblMun.Visible = bolvalor
        lblPai.Visible = bolvalor
        lblEma.Visible = bolvalor
        lblUsoCfdi.Visible = bolvalor
        lblRegimenFiscal.Visible = bolvalor

        txtRfc.Visible = bolvalor
        txtNom.Visible = bolvalor
        txtDom.Visible = bolvalor
        txtNum.Visible = bolvalor
        txtCol.Visible = bolvalor
        txtCiu.Visible = bolvalor
        txtCp.Visible = bolvalor
        txtEdo.Visible = bolvalor
        txtMun.Visible = bolvalor
        txtPai.Visible = bolvalor
        txtEma.Visible = bolvalor
        cmbUsoCfdi.Visible = bolvalor
        cmbRegimenFiscal.Visible = bolvalor

        RfcSearchButton.Visible = bolvalor
        imgRfc.Visible = bolvalor
        RfcCaptionLabel.Visible = bolvalor
        btnFac.Visible = bolvalor
        btnFac.Enabled = bolvalor
        btnReg.Visible = bolvalor

        lblMsg3.Visible = bolvalor
        imgFac.Visible = bolvalor
    End Sub


    ''' <summary>
    ''' Changes only whether the customer fields and dropdowns can be edited; visibility is left to
    ''' ActivarInactivar_Rfc.
    ''' </summary>
    Private Sub Enable_Rfc()
        txtRfc.Enabled = True
        txtNom.Enabled = True
        txtDom.Enabled = True
        txtNum.Enabled = True
        txtCol.Enabled = True
        txtCiu.Enabled = True
        txtCp.Enabled = True
        txtEdo.Enabled = True
        txtMun.Enabled = True
        txtPai.Enabled = True
        txtEma.Enabled = True

        cmbUsoCfdi.Enabled = True
        cmbRegimenFiscal.Enabled = True

    End Sub
    ''' <summary>
    ''' Counterpart of Enable_Rfc: locks the same fields and both dropdowns without hiding them.
    ''' </summary>
    Private Sub Disable_Rfc()

        txtRfc.Enabled = False
        txtNom.Enabled = False
        txtDom.Enabled = False
        txtNum.Enabled = False
        txtCol.Enabled = False
        txtCiu.Enabled = False
        txtCp.Enabled = False
        txtEdo.Enabled = False
        txtMun.Enabled = False
        txtPai.Enabled = False
        txtEma.Enabled = False


        cmbUsoCfdi.Enabled = False
        cmbRegimenFiscal.Enabled = False

    End Sub

    ''' <summary>
    ''' Binds the régimen fiscal and uso CFDI dropdowns. Lists received from the back end in
    ''' Page_Load take priority. When a list is Nothing or empty, the matching CSV in the Sierra
    ''' folder is read instead, with no header row. A back-end list is turned into a DataTable by
    ''' serializing it to JSON and reading it back, so its columns follow the property order of the
    ''' list items. An exception stops binding at the failing step and is logged with the default
    ''' INFO type.
    ''' </summary>
    Public Sub FillDropDownLists()
        Try
            Dim dtr As New DataTable
            Dim dtu As New DataTable


            If IsNothing(usosCFDI) OrElse usosCFDI.Count = 0 Then
                dtu = Text_To_DataTable(Server.MapPath("Sierra") & "\usoCFDI.csv", ",", False)
            Else
                dtu = JsonConvert.DeserializeObject(Of DataTable)(JsonConvert.SerializeObject(usosCFDI))
            End If

            If IsNothing(regimenFiscales) OrElse regimenFiscales.Count = 0 Then
                dtr = Text_To_DataTable(Server.MapPath("Sierra") & "\regimenFiscal.csv", ",", False)
            Else
                dtr = JsonConvert.DeserializeObject(Of DataTable)(JsonConvert.SerializeObject(regimenFiscales))
            End If

            ' Columns are renamed by position, so either source must put the code first and the
            ' description second. A source with fewer than two columns throws here and ends up in
            ' the log.
            dtr.Columns(0).ColumnName = "RegimenFiscal"
            dtr.Columns(1).ColumnName = "Descripcion"
            dtr.AcceptChanges()

            dtu.Columns(0).ColumnName = "UsoCFDI"
            dtu.Columns(1).ColumnName = "Descripcion"
            dtu.AcceptChanges()

            cmbRegimenFiscal.DataSource = Nothing
            cmbRegimenFiscal.DataSource = dtr
            cmbRegimenFiscal.DataTextField = "Descripcion"
            cmbRegimenFiscal.DataValueField = "RegimenFiscal"
            cmbRegimenFiscal.DataBind()

            cmbUsoCfdi.DataSource = Nothing
            cmbUsoCfdi.DataSource = dtu
            cmbUsoCfdi.DataTextField = "Descripcion"
            cmbUsoCfdi.DataValueField = "UsoCFDI"
            cmbUsoCfdi.DataBind()

            ' defCboUsoCfdi is the index that btnRFC_Click selects in cmbUsoCfdi. It stays 0 when
            ' the lists came from the CSV files or when no item matches.
            defCboUsoCfdi = 0
            If Not IsNothing(usosCFDI) AndAlso usosCFDI.Count > 0 Then

                For x As Integer = 0 To cmbUsoCfdi.Items.Count - 1
                    ' The default is compared by its first space-separated word: a defaultUsoCfdi
                    ' of "ABC some text" selects the item whose value is "ABC".
                    If cmbUsoCfdi.Items(x).Value = defaultUsoCfdi.Split(" ")(0) Then
                        defCboUsoCfdi = x
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            WriteLog("FillDropdownList - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds an Allow rule granting FullControl on FolderPath to the given account, inherited by
    ''' subfolders and files. Page_Load passes the process's own Windows identity and the Docs
    ''' folder. Any failure, such as lacking the right to change the folder's access rules, is
    ''' ignored.
    ''' </summary>
    Public Sub Change_Perms(group As String, FolderPath As String)

        Try
            Dim SecurityInfo As New System.IO.DirectoryInfo(FolderPath)
            Dim Permisos As System.Security.AccessControl.DirectorySecurity = SecurityInfo.GetAccessControl()
            Permisos.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(
                group, System.Security.AccessControl.FileSystemRights.FullControl,
                System.Security.AccessControl.InheritanceFlags.ContainerInherit Or
                System.Security.AccessControl.InheritanceFlags.ObjectInherit,
                System.Security.AccessControl.PropagationFlags.None,
                System.Security.AccessControl.AccessControlType.Allow))
            SecurityInfo.SetAccessControl(Permisos)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Normalises the case of the customer fields: names and address in upper case, e-mail in lower
    ''' case. The street number and postal code are left as typed.
    ''' </summary>
    Private Sub Reasignar_Campos()
        txtRfc.Text = txtRfc.Text.ToUpper
        txtNom.Text = txtNom.Text.ToUpper
        txtDom.Text = txtDom.Text.ToUpper
        txtCol.Text = txtCol.Text.ToUpper
        txtCiu.Text = txtCiu.Text.ToUpper
        txtEdo.Text = txtEdo.Text.ToUpper
        txtMun.Text = txtMun.Text.ToUpper
        txtPai.Text = txtPai.Text.ToUpper
        txtEma.Text = txtEma.Text.ToLower
    End Sub

    ''' <summary>
    ''' Puts the page back in its initial state after a successful invoice. Both blocks are cleared
    ''' and hidden, messages and the cancel button are hidden, and focus goes to the ticket box. The
    ''' download links are hidden too, so a caller that wants one shown must set it after this call.
    ''' </summary>
    Private Sub Finalizar()
        Inicializar_CamposSku()
        Inicializar_CamposRfc()
        Inicializar_Mensajes()
        ActivarInactivar_Sku(False)
        ActivarInactivar_Rfc(False)
        btnCanc.Visible = False
        Beep()
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "SetFocus", "document.getElementById('" + txtSku.ClientID + "').focus();", True)
    End Sub

    ''' <summary>
    ''' Goes back to RFC entry for the same note. Customer data and its Session keys are cleared,
    ''' but Session("ticket") is kept, so the next invoice request still targets the note already
    ''' found. The ticket controls are hidden and only the RFC box and its search button are shown.
    ''' </summary>
    Protected Sub btnReg_Click(sender As Object, e As EventArgs) Handles btnReg.Click
        Inicializar_CamposRfc()
        ActivarInactivar_Rfc(False)
        Inicializar_Mensajes()
        txtRfc.Enabled = True
        RfcSearchButton.Enabled = True

        lblRfc.Visible = True
        txtRfc.Visible = True
        RfcSearchButton.Visible = True
        imgRfc.Visible = True
        RfcCaptionLabel.Visible = True
        lblMsg.Text = ""
        btnCanc.Visible = True
        SkuSearchButton.Visible = False
        imgSku.Visible = False
        SkuStatusImage.Visible = False
        lblMsg7.Visible = False
        imgCodBar.Visible = False
        lblSku2.Visible = False
        btnFac.Visible = False
        ' btnFac is hidden but left enabled, so it works again once btnRFC_Click shows the
        ' customer block.
        btnFac.Enabled = True
        btnReg.Visible = False
        lblMsg.Visible = False
        HyperLink_Pdf.Visible = False

        imgFac.Visible = False
        lblMsg3.Visible = False

        txtRfc.Text = ""

        Session("rfc") = String.Empty
        Session("email") = String.Empty
        Session("usocfdi") = String.Empty
        Session("filename") = String.Empty

        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "SetFocus", "document.getElementById('" + txtRfc.ClientID + "').focus();", True)
    End Sub

    ''' <summary>
    ''' Abandons the current note: resets both blocks, deletes any zip already built for it and
    ''' clears every Session key used by the flow, ticket included.
    ''' </summary>
    Protected Sub btnCanc_Click(sender As Object, e As EventArgs) Handles btnCanc.Click
        Inicializar_CamposSku()
        Inicializar_CamposRfc()
        Inicializar_Mensajes()
        ActivarInactivar_Sku(False)
        ActivarInactivar_Rfc(False)

        Try 'Borra temp.zip
            ' The zip path is rebuilt the same way GetPdfXml names it, with spaces as underscores,
            ' so this must run before Session("filename") is cleared below. Errors while deleting
            ' are ignored.
            If File.Exists(Server.MapPath("Docs") & "\" & Session("filename").Replace(" ", "_") & ".zip") Then
                File.Delete(Server.MapPath("Docs") & "\" & Session("filename").Replace(" ", "_") & ".zip")
            End If
        Catch ex As Exception

        End Try

        btnCanc.Visible = False
        Session("rfc") = String.Empty
        Session("email") = String.Empty
        Session("ticket") = String.Empty
        Session("usocfdi") = String.Empty
        Session("filename") = String.Empty
        lblMsg.Visible = False
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "SetFocus", "document.getElementById('" + txtSku.ClientID + "').focus();", True)
    End Sub

    ''' <summary>
    ''' Reads a delimited file into a DataTable of string columns, honouring fields enclosed in
    ''' quotes. With header True, the first line supplies the column names and is not added as a
    ''' row. With header False, the columns are named Column_1 to Column_n from the field count of
    ''' the first line, and that line becomes the first row. A copy of the table is returned.
    ''' </summary>
    Public Function Text_To_DataTable(path As String, delimitter As Char, header As Boolean) As DataTable

        Using tfp As New Microsoft.VisualBasic.FileIO.TextFieldParser(path)
            tfp.TextFieldType = FileIO.FieldType.Delimited
            tfp.HasFieldsEnclosedInQuotes = True
            tfp.SetDelimiters(delimitter)
            Dim currentTextFields As String()
            Dim isFirstTime As Boolean = True

            Dim dt As New DataTable

            'Loop through file until reaching a blank line
            While Not tfp.EndOfData
                currentTextFields = tfp.ReadFields()

                Try
                    'create a new row if not header
                    If isFirstTime Then
                        'create columns
                        If header Then
                            For Each currentField As String In currentTextFields
                                dt.Columns.Add(New DataColumn(currentField, GetType(String)))
                            Next
                            isFirstTime = True
                        Else
                            For i = 1 To currentTextFields.Length
                                dt.Columns.Add(New DataColumn(String.Format("Column_{0}", i), GetType(String)))
                            Next
                            isFirstTime = False
                        End If
                    End If

                    ' Skips only the header line. isFirstTime is still True here only when header
                    ' was True, and it is cleared right after, so every later line becomes a row.
                    If isFirstTime = False Then
                        dt.Rows.Add(currentTextFields.ToArray)
                    End If
                    isFirstTime = False

                Catch ex As FileIO.MalformedLineException
                    WriteLog("Line " + ex.Message + "is not valid and will be skipped.", "ERROR")
                End Try


            End While

            'Now you have DataTable

            Return dt.Copy
        End Using
    End Function

    ''' <summary>
    ''' Writes a DataTable as delimited text, optionally starting with a line of column names. The
    ''' writer is closed in Finally even when a row fails part-way.
    ''' </summary>
    Public Sub DataTable_To_Text(table As DataTable, filename As String, header As Boolean, sepChar As String)
        Dim writer As System.IO.StreamWriter = Nothing
        Try
            writer = New System.IO.StreamWriter(filename)

            Dim sep As String = ""
            Dim builder As New System.Text.StringBuilder

            If header Then
                sep = ""
                builder = New System.Text.StringBuilder
                For Each col As DataColumn In table.Columns
                    builder.Append(sep).Append(col.ColumnName)
                    sep = sepChar
                Next
                writer.WriteLine(builder.ToString())
            End If

            For Each row As DataRow In table.Rows
                sep = ""
                builder = New System.Text.StringBuilder

                For Each col As DataColumn In table.Columns
                    Dim strValue As String
                    ' Decimal columns are written with two decimals and right-aligned to ten
                    ' characters: 1234.5 becomes "   1234.50".
                    If col.DataType.Name = "Decimal" Then
                        strValue = row(col.ColumnName)
                        strValue = CDec(strValue).ToString("F2")
                        strValue = strValue.PadLeft(10, " ")
                    Else
                        strValue = row(col.ColumnName)
                    End If
                    ' A value containing the separator is wrapped in double quotes so it still
                    ' reads back as one field.
                    If strValue.Contains(sepChar) Then
                        builder.Append(sep).Append(Chr(34) & strValue & Chr(34))
                    Else
                        builder.Append(sep).Append(strValue)
                    End If


                    sep = sepChar
                Next
                writer.WriteLine(builder.ToString())
            Next

        Finally
            If writer IsNot Nothing Then writer.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the back-end settings from Sierra\Url.txt. A line starting with "apiserver" (any case)
    ''' sets backendServer, and one starting with "apikey" sets backendApiKey. The value is the text
    ''' between the first "=" and any second one, trimmed, and the server value also loses trailing
    ''' slashes: "apiserver = base/" gives "base". Returns True even when neither key appears. An
    ''' unreadable file, or a matching line without "=", returns False and is logged.
    ''' </summary>
    Private Function Leer_Url() As Boolean
        Try
            For Each sLine As String In File.ReadLines(Server.MapPath("Sierra") & "\Url.txt")
                If sLine.ToLower.StartsWith("apiserver") Then
                    backendServer = sLine.Split("=")(1).Trim.TrimEnd("/")
                ElseIf sLine.ToLower.StartsWith("apikey") Then
                    backendApiKey = sLine.Split("=")(1).Trim
                End If
            Next
            Return True
        Catch ex As Exception
            Leer_Url = False
            WriteLog("Reading Url.txt -- " & ex.Message, "ERROR")
        End Try
    End Function

    ''' <summary>
    ''' The back end's answer read as T, or sinRespuesta when it is not JSON (an error page, say).
    ''' </summary>
    Private Function Leer_Json(Of T)(vString As String, sinRespuesta As T) As T
        ' Only JSON errors fall back to sinRespuesta; other exceptions reach the caller. An empty
        ' body or a literal null deserializes to Nothing rather than throwing, which is why
        ' btnSku_Click also wraps the call in If(...).
        Try
            Return JsonConvert.DeserializeObject(Of T)(vString, JSONDecimalSettings)
        Catch ex As JsonException
            WriteLog("Respuesta no valida - " & ex.Message, "ERROR")
            Return sinRespuesta
        End Try
    End Function

    ''' <summary>
    ''' Runs z7za.exe from the bin folder to add strFiles to the archive at strZipname, and judges
    ''' success by the exit code. Returns False without starting anything when the executable is
    ''' missing.
    ''' </summary>
    Public Function ZipFiles(ByVal strZipname As String, ByVal strFiles As String) As Boolean
        Try

            If Not File.Exists(Server.MapPath("bin") & "\z7za.exe") Then
                Return False
            End If
            Directory.CreateDirectory(mStrLogpath & "\zip")

            Dim pProcess As New Process
            Dim strOutput As String = String.Empty
            Dim strErr As String = String.Empty

            ' Quotes are stripped from both paths before they are wrapped in quotes, so each path
            ' stays a single argument. Example: ("X\Docs\a_b.zip", "Y\*") gives a -tzip -mmt30
            ' -bb3 "X\Docs\a_b.zip" "Y\*".
            Dim strArguments As String = "a -tzip -mmt30 -bb3" & " " & Chr(34) & strZipname.Replace(Chr(34), String.Empty) & Chr(34) & " " & Chr(34) & strFiles.Replace(Chr(34), String.Empty) & Chr(34)
            pProcess.StartInfo.Arguments = strArguments
            pProcess.StartInfo.WindowStyle = ProcessWindowStyle.Minimized
            pProcess.StartInfo.RedirectStandardOutput = True
            pProcess.StartInfo.RedirectStandardError = True
            pProcess.StartInfo.RedirectStandardInput = True
            pProcess.StartInfo.UseShellExecute = False
            pProcess.StartInfo.FileName = Server.MapPath("bin") & "\z7za.exe"
            ' The working directory mStrLogpath\zip is created just above, so the process can
            ' start there even on a fresh server.
            pProcess.StartInfo.WorkingDirectory = mStrLogpath & "\zip"
            pProcess.StartInfo.Verb = "runas"
            pProcess.StartInfo.CreateNoWindow = True
            pProcess.Start()

            Dim sIn As StreamWriter = pProcess.StandardInput
            Dim sOut As StreamReader = pProcess.StandardOutput
            Dim sErr As StreamReader = pProcess.StandardError
            ' Both output streams are read to the end before WaitForExit.
            While Not sOut.EndOfStream
                Dim strTmp As String = sOut.ReadLine()
                strOutput += strTmp + vbCrLf
            End While

            While Not sErr.EndOfStream
                Dim strTmp As String = sErr.ReadLine()
                strErr += strTmp + vbCrLf
            End While

            sIn.Close()
            pProcess.WaitForExit()
            Dim iExitCode As Integer = pProcess.ExitCode
            pProcess.Close()

            ' Exit codes 0 and 1 both count as success. Any other code means the archive was not
            ' written, and GetPdfXml then reports no file.
            If iExitCode = 0 Then
                Return True
            ElseIf iExitCode = 1 Then
                Return True
            Else 'cant create new zip file
                Return False
            End If

        Catch e As Exception
            WriteLog("Zip: " & e.Message, "ERROR")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Runs only on the first GET of the page; postbacks keep the state already set up. Sets
    ''' process-wide TLS and connection settings for outgoing calls. Gives the session a new guid
    ''' and empty flow keys, and creates the log and per-session temp folders. Then it loads the
    ''' back-end settings and catalogs. If Sierra\Url.txt is missing or unreadable, a script alerts
    ''' the user and tries to close the window.
    ''' </summary>
    Protected Async Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Page.IsPostBack Then Exit Sub

        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        ServicePointManager.Expect100Continue = True
        ServicePointManager.DefaultConnectionLimit = 9999
        ' The callback accepts a server certificate only when no SSL policy error was reported for
        ' it.
        ServicePointManager.ServerCertificateValidationCallback =
                Function(ByVal se As Object,
                         ByVal cert As System.Security.Cryptography.X509Certificates.X509Certificate,
                         ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain,
                         ByVal sslerror As System.Net.Security.SslPolicyErrors) sslerror = System.Net.Security.SslPolicyErrors.None

        Session("guid") = Guid.NewGuid.ToString()
        Session("rfc") = String.Empty
        Session("email") = String.Empty
        Session("ticket") = String.Empty
        Session("usocfdi") = String.Empty
        Session("filename") = String.Empty

        ' The log root sits on the drive of the current directory: with CurDir() "D:\sites", Mid
        ' takes "D:" and the root becomes "D:\SierraDocs\Web".
        mStrLogpath = Mid(CurDir(), 1, 2) & "\SierraDocs\Web"
        Directory.CreateDirectory(mStrLogpath)
        ' Each session gets its own TEMP subfolder named after its session ID. GetPdfXml zips this
        ' folder as a whole.
        Session("templocalpath") = mStrLogpath & "\TEMP\" & Session.SessionID
        Directory.CreateDirectory(Session("templocalpath"))

        WriteLog("Nuevo accesso || " & Request.UserAgent.ToString & " || " & Request.Url.ToString, " INFO")
        lblMsg.Visible = False

        Inicializar_CamposSku()
        Inicializar_CamposRfc()
        Inicializar_Mensajes()
        ActivarInactivar_Sku(False)
        ActivarInactivar_Rfc(False)
        If IO.File.Exists(Server.MapPath("Sierra") & "\Url.txt") Then
            Dim sAssemblyPath As String = Reflection.Assembly.GetExecutingAssembly.Location
            ' The version label comes from the ProductVersion of the executing assembly's file.
            LblVer.Text = "v" & FileVersionInfo.GetVersionInfo(sAssemblyPath).ProductVersion
            If Not Leer_Url() Then
                ScriptManager.RegisterStartupScript(Me, Me.GetType(), "Salir", "alert('Error al leer parametros...');window.open('', '_self', '');window.close();", True)
                Exit Sub
            End If

            Dim cliente As HttpClient = HttpClientSingleton.Instance
            Dim Task_GetResp As HttpResponseMessage = New HttpResponseMessage
            Dim vString As String
            Try
                ' If GetAsync throws, Task_GetResp stays the empty message created above. The
                ' Content test below is what separates "no reply" from a reply.
                Task_GetResp = Await cliente.GetAsync("cfdidata")

            Catch ex1 As WebException
                WriteLog(cliente.BaseAddress.PathAndQuery & " httpclient webexception. - " & ex1.Message, "ERROR")
            Catch ex As Exception
                WriteLog(cliente.BaseAddress.PathAndQuery & " httpclient exception. - " & ex.Message, "ERROR")
            End Try

            If Not IsNothing(Task_GetResp.Content) Then
                vString = Await Task_GetResp.Content.ReadAsStringAsync()
                Dim cfdiData As CFDIData

                If Task_GetResp.IsSuccessStatusCode Then
                    ' A 2xx reply supplies the company name, the default uso CFDI and both
                    ' catalogs read by FillDropDownLists. Any other status only shows a
                    ' placeholder name, and FillDropDownLists then falls back to the CSV files for
                    ' empty lists.
                    cfdiData = JsonConvert.DeserializeObject(Of CFDIData)(vString, JSONDecimalSettings)
                    lblNomEmp.Text = cfdiData.nombre
                    defaultUsoCfdi = cfdiData.defaultUsoCfdi
                    usosCFDI = cfdiData.usosCfdi
                    regimenFiscales = cfdiData.regimenFiscales
                Else
                    lblNomEmp.Text = "NOMBRE DE LA EMPRESA"
                End If
            End If

            FillDropDownLists()
            ' Grants the process identity full control over Docs, where GetPdfXml writes the zips
            ' served by the download links.
            Change_Perms(System.Security.Principal.WindowsIdentity.GetCurrent().Name, Server.MapPath("Docs"))
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "SetFocus", "document.getElementById('" + txtSku.ClientID + "').focus();", True)
        Else
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "Salir", "alert('No existe archivo de configuracion...');window.open('', '_self', '');window.close();", True)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Step one: looks up the note typed in txtSku through GET rfcticket/{ticket}. The search
    ''' button is disabled at the start, and every branch below re-enables it. The reply leads to
    ''' one of three outcomes: an error message; an already invoiced note whose files are offered
    ''' for download; or a note ready to invoice, which shows its amounts and opens the RFC step.
    ''' </summary>
    Protected Async Sub btnSku_Click(sender As Object, e As EventArgs) Handles SkuSearchButton.Click
        SkuSearchButton.Enabled = False

        lblMsg6.Visible = False
        lblMsg6.Text = String.Empty
        HyperLink_Archivo.Visible = False
        HyperLink_Pdf.Visible = False
        lblMsg.Visible = False
        lblMsg4.Visible = False
        Session("rfc") = String.Empty
        Session("email") = String.Empty
        Session("ticket") = String.Empty
        Session("usocfdi") = String.Empty
        Session("filename") = String.Empty

        WriteLog("Busqueda de nota: " & txtSku.Text.Trim, " INFO")
        ' The trimmed ticket is kept in Session for FacturarAsync and for the "T:" tag written by
        ' WriteLog.
        Session("ticket") = txtSku.Text.Trim
        Dim cliente As HttpClient = HttpClientSingleton.Instance
        Dim Task_GetResp As HttpResponseMessage = New HttpResponseMessage
        Try
            Task_GetResp = Await cliente.GetAsync("rfcticket/" & Session("ticket"))

        Catch ex1 As WebException
            WriteLog(cliente.BaseAddress.PathAndQuery & " httpclient webexception. - " & ex1.Message, "ERROR")
        Catch ex As Exception
            WriteLog(cliente.BaseAddress.PathAndQuery & " httpclient exception. - " & ex.Message, "ERROR")
        End Try

        If Not IsNothing(Task_GetResp.Content) Then
            Dim vString As String
            vString = Await Task_GetResp.Content.ReadAsStringAsync()

            Dim rfcTicketResponse As New RfcTicketResponse
            ' Falls back to an empty RfcTicketResponse both when the body is not JSON and when it
            ' deserializes to Nothing, so rfcTicketResponse itself is never Nothing below.
            rfcTicketResponse = If(Leer_Json(vString, rfcTicketResponse), rfcTicketResponse)
            If Task_GetResp.IsSuccessStatusCode Then

                ' Even with a 2xx status the back end can report failure through status; its msg
                ' is then shown as sent.
                If Not Convert.ToBoolean(rfcTicketResponse.status) Then
                    'Recibió una respuesta de respuesta de error del servidor
                    WriteLog(rfcTicketResponse.msg)
                    lblMsg6.Visible = True
                    lblMsg6.Text = rfcTicketResponse.msg
                    SkuSearchButton.Enabled = True
                    ScriptManager.RegisterStartupScript(Me, Me.GetType(), "SetFocus", "document.getElementById('" + txtSku.ClientID + "').focus();", True)
                ElseIf rfcTicketResponse.factura Then
                    'La nota ya está facturada por lo tanto solo muestro la factura, el boton Pdf, cancelar y boton archivos, máximo dos pruebas
                    Session("filename") = rfcTicketResponse.datosFactura.fileName

                    ' The invoice number is the series followed by the folio padded to eight
                    ' digits: series "A" with folio 123 gives "A00000123". Session("filename") is
                    ' set just above so btnCanc_Click can delete this zip later.
                    Dim nfactura As String = rfcTicketResponse.datosFactura.serie & rfcTicketResponse.datosFactura.folio.ToString.PadLeft(8, "0")
                    lblMsg6.Visible = True
                    lblMsg6.Text = "Nota ya facturada..."
                    WriteLog(lblMsg6.Text & " F: " & nfactura)

                    Dim archivo As String = GetPdfXml(rfcTicketResponse.datosFactura.pdfFile64, rfcTicketResponse.datosFactura.xmlFile64, rfcTicketResponse.datosFactura.fileName, nfactura)

                    WriteLog("Se genero el archivo " & archivo)
                    HyperLink_Archivo.Text = "Descargar factura Pdf y Xml"
                    ' The link points at Docs/ resolved against the current page URL, followed by
                    ' the URL-encoded zip name. It stays hidden when GetPdfXml returned an empty
                    ' name.
                    HyperLink_Archivo.NavigateUrl = New Uri(Request.Url, "Docs/").ToString + HttpUtility.UrlPathEncode(archivo)
                    HyperLink_Archivo.Visible = Not String.IsNullOrEmpty(archivo)
                    HyperLink_Pdf.Visible = False
                    btnCanc.Visible = True
                    SkuSearchButton.Enabled = True
                    ScriptManager.RegisterStartupScript(Me, Me.GetType(), "SetFocus", "document.getElementById('" + txtSku.ClientID + "').focus();", True)
                Else
                    'Se encuentra la nota y se continúa con la facturación
                    WriteLog("Nota encontrada, folio: " & rfcTicketResponse.nota)
                    ' Amounts use the "N2" format of the current culture; under an English culture
                    ' 1234.5 is shown as "1,234.50". The boxes are then right-aligned and locked.
                    txtSub.Text = rfcTicketResponse.subtotal.ToString("N2").Trim
                    txtIva.Text = rfcTicketResponse.iva.ToString("N2").Trim
                    txtTot.Text = rfcTicketResponse.total.ToString("N2").Trim
                    txtSub.Attributes.Add("style", "text-align:right")
                    txtIva.Attributes.Add("style", "text-align:right")
                    txtTot.Attributes.Add("style", "text-align:right")

                    HyperLink_Archivo.Visible = False
                    HyperLink_Pdf.Visible = False


                    txtSku.Enabled = False
                    SkuSearchButton.Enabled = False
                    txtSub.Enabled = False
                    txtIva.Enabled = False
                    txtTot.Enabled = False
                    txtRfc.Enabled = True
                    RfcSearchButton.Enabled = True


                    lblRfc.Visible = True
                    txtRfc.Visible = True
                    RfcSearchButton.Visible = True
                    imgRfc.Visible = True
                    RfcCaptionLabel.Visible = True

                    ' Moves from the ticket step to the RFC step. Of the customer block, only the
                    ' RFC box and its search button are shown here; the rest appears after
                    ' btnRFC_Click.
                    ActivarInactivar_Sku(True)
                    lblMsg.Text = ""
                    btnCanc.Visible = True
                    SkuSearchButton.Visible = False
                    imgSku.Visible = False
                    SkuStatusImage.Visible = False
                    lblMsg7.Visible = False
                    imgCodBar.Visible = False
                    lblSku2.Visible = False
                    lblMsg6.Visible = False
                    SkuSearchButton.Enabled = True

                    ScriptManager.RegisterStartupScript(Me, Me.GetType(), "SetFocus", "document.getElementById('" + txtRfc.ClientID + "').focus();", True)

                End If
            Else
                ' On a non-2xx reply, the back end's message is shown when it sent one with a
                ' false status. Otherwise the HTTP status is shown, for example "Busqueda 404 Not
                ' Found", because Visual Basic concatenates the enum as its number.
                If Not (Convert.ToBoolean(rfcTicketResponse.status)) AndAlso Not String.IsNullOrEmpty(rfcTicketResponse.msg) Then
                    'El servidor mandó una respuesta negativa de servicio
                    WriteLog(rfcTicketResponse.msg)
                    lblMsg6.Visible = True
                    lblMsg6.Text = rfcTicketResponse.msg
                    SkuSearchButton.Enabled = True
                    ScriptManager.RegisterStartupScript(Me, Me.GetType(), "SetFocus", "document.getElementById('" + txtSku.ClientID + "').focus();", True)
                Else
                    'Respuesta de servicio inesperada
                    WriteLog("Busqueda " & Task_GetResp.StatusCode & " " & Task_GetResp.ReasonPhrase, "ERROR")
                    lblMsg6.Visible = True
                    lblMsg6.Text = "Busqueda " & Task_GetResp.StatusCode & " " & Task_GetResp.ReasonPhrase
                    SkuSearchButton.Enabled = True
                    ScriptManager.RegisterStartupScript(Me, Me.GetType(), "SetFocus", "document.getElementById('" + txtSku.ClientID + "').focus();", True)
                End If
            End If
        Else
            ' Reached when no reply arrived, for instance because the request threw.
            lblMsg6.Visible = True
            lblMsg6.Text = "Sin conexion con el servidor, intente de nuevo"
            SkuSearchButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Step two: checks the RFC's shape, looks it up through GET rfcclientes/{rfc} and opens the
    ''' customer form. The form is prefilled for a known customer or left almost empty for a new
    ''' one. A 404 is treated as a new customer, just like a 2xx reply with a count of zero.
    ''' </summary>
    Protected Async Sub btnRFC_Click(sender As Object, e As EventArgs) Handles RfcSearchButton.Click
        Session("rfc") = String.Empty
        Session("email") = String.Empty
        Session("usocfdi") = String.Empty
        Session("filename") = String.Empty

        Dim newClient As Boolean = False
        ' Shape check before any request. The text needs at least 12 characters (counted before
        ' trimming) and must end in "A" or a digit: "…7" and "…A" pass, "…Z" fails. A failure
        ' shows lblMsg8 and keeps focus on the RFC box.
        If Len(txtRfc.Text) < 12 Then
            Beep()
            lblMsg8.Visible = True
            RfcSearchButton.Enabled = True
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "SetFocus", "document.getElementById('" + txtRfc.ClientID + "').focus();", True)
            Exit Sub
        Else
            lblMsg8.Visible = False
            txtRfc.Text = txtRfc.Text.ToUpper.Trim
            If (Mid(txtRfc.Text, Len(txtRfc.Text), 1) <> "A" AndAlso Not IsNumeric(Mid(txtRfc.Text, Len(txtRfc.Text), 1))) Then
                Beep()
                lblMsg8.Visible = True
                RfcSearchButton.Enabled = True
                ScriptManager.RegisterStartupScript(Me, Me.GetType(), "SetFocus", "document.getElementById('" + txtRfc.ClientID + "').focus();", True)
                Exit Sub
            End If
        End If

        Dim cliente As HttpClient = HttpClientSingleton.Instance
        Dim Task_GetResp As HttpResponseMessage = New HttpResponseMessage
        Try
            Task_GetResp = Await cliente.GetAsync("rfcclientes/" & txtRfc.Text.ToUpper.Trim)

        Catch ex1 As WebException
            WriteLog(cliente.BaseAddress.PathAndQuery & " httpclient webexception. - " & ex1.Message, "ERROR")
        Catch ex As Exception
            WriteLog(cliente.BaseAddress.PathAndQuery & " httpclient exception. - " & ex.Message, "ERROR")
        End Try

        If Not IsNothing(Task_GetResp.Content) Then
            Dim vString As String
            vString = Await Task_GetResp.Content.ReadAsStringAsync()

            Dim rfcClientResponse As RfcClientResponse
            rfcClientResponse = Leer_Json(Of RfcClientResponse)(vString, Nothing)
            lblMsg4.Visible = True
            If Task_GetResp.IsSuccessStatusCode Then
                'Se encuentra el cliente en la base de datos
                If CDbl(rfcClientResponse.count) > 0 Then
                    ' count goes through CDbl, so it may arrive as text or as a number. A value
                    ' above zero means the customer exists and clients(0) holds its data.
                    lblMsg4.Text = "***  Modificar información  ***"
                    WriteLog("Busqueda de RFC " & txtRfc.Text.ToUpper.Trim & " completada -- Cliente ya existente")
                Else
                    lblMsg4.Text = "***  Nueva Alta  ***"
                    WriteLog("Busqueda de RFC " & txtRfc.Text.ToUpper.Trim & " completada -- Nuevo cliente")
                    newClient = True
                End If

                Session("rfc") = txtRfc.Text.ToUpper.Trim

                If Not (newClient) Then
                    txtRfc.Text = rfcClientResponse.clients(0).rfc.ToUpper
                    txtNom.Text = rfcClientResponse.clients(0).nombre.ToUpper
                    txtDom.Text = rfcClientResponse.clients(0).calle.ToUpper
                    txtCol.Text = rfcClientResponse.clients(0).colonia.ToUpper
                    txtCiu.Text = rfcClientResponse.clients(0).ciudad.ToUpper
                    txtEdo.Text = rfcClientResponse.clients(0).estado.ToUpper
                    txtMun.Text = rfcClientResponse.clients(0).municipio.ToUpper
                    txtPai.Text = rfcClientResponse.clients(0).pais.ToUpper
                    txtEma.Text = rfcClientResponse.clients(0).email.ToLower
                    txtCp.Text = rfcClientResponse.clients(0).codigopostal
                    txtNum.Text = rfcClientResponse.clients(0).numero

                    ' When the stored customer has no régimen fiscal, one is picked from the RFC
                    ' length: 12 characters selects "601" and any other length "612". The picked
                    ' value has to exist among the items FillDropDownLists bound.
                    If String.IsNullOrEmpty(rfcClientResponse.clients(0).regimenFiscal.c_RegimenFiscal) Then
                        If rfcClientResponse.clients(0).rfc.Length = 12 Then
                            cmbRegimenFiscal.SelectedValue = "601"
                        Else 'personas fisica
                            cmbRegimenFiscal.SelectedValue = "612"
                        End If
                    Else
                        cmbRegimenFiscal.SelectedValue = rfcClientResponse.clients(0).regimenFiscal.c_RegimenFiscal
                    End If

                Else
                    txtPai.Text = "MEXICO"
                End If

                ' The RFC is locked once the lookup succeeds, so the save in UpdatingRfcAsync uses
                ' the RFC that was searched.
                txtRfc.Enabled = False
                RfcSearchButton.Enabled = False
                ' Pre-selects the default uso CFDI index found by FillDropDownLists.
                cmbUsoCfdi.SelectedIndex = defCboUsoCfdi

            Else
                If Task_GetResp.StatusCode = HttpStatusCode.NotFound Then
                    lblMsg4.Text = "***  Nueva Alta  ***"
                    WriteLog("Busqueda de RFC " & txtRfc.Text.ToUpper.Trim & " completada -- Nuevo cliente")
                    newClient = True
                    Session("rfc") = txtRfc.Text.ToUpper.Trim

                    txtPai.Text = "MEXICO"

                    txtRfc.Enabled = False
                    RfcSearchButton.Enabled = False
                    cmbUsoCfdi.SelectedIndex = defCboUsoCfdi
                Else
                    ' Any other error shows the status in lblMsg4 and returns before the customer
                    ' block opens, leaving both search buttons enabled for another try.
                    WriteLog("Busqueda " & Task_GetResp.StatusCode & " " & Task_GetResp.ReasonPhrase, "ERROR")
                    lblMsg4.Text = "Busqueda " & Task_GetResp.StatusCode & " " & Task_GetResp.ReasonPhrase
                    SkuSearchButton.Enabled = True
                    RfcSearchButton.Enabled = True
                    ScriptManager.RegisterStartupScript(Me, Me.GetType(), "SetFocus", "document.getElementById('" + txtSku.ClientID + "').focus();", True)
                    Exit Sub
                End If
            End If
        End If

        ' Reached for a found or a new customer: shows the full form, hides the RFC search
        ' controls and moves focus to the name box.
        ActivarInactivar_Rfc(True)
        btnCanc.Visible = True
        RfcSearchButton.Visible = False
        imgRfc.Visible = False
        RfcCaptionLabel.Visible = False 'RFC
        HyperLink_Archivo.Visible = False
        HyperLink_Pdf.Visible = False
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "SetFocus", "document.getElementById('" + txtNom.ClientID + "').focus();", True)

    End Sub
    ''' <summary>
    ''' Step three: saves the customer data and requests the invoice only if the back end confirms
    ''' the save. btnFac is disabled at the start, and the called methods re-enable it when
    ''' something fails. Startup calls to the page script functions disableTextboxes() and
    ''' enableTextboxes() are registered around the work.
    ''' </summary>
    Protected Async Sub btnFact_Click(sender As Object, e As EventArgs) Handles btnFac.Click
        Session("email") = String.Empty
        Session("usocfdi") = String.Empty
        Session("filename") = String.Empty

        Page.ClientScript.RegisterStartupScript(Me.GetType(), "DisableTextboxesScript", "disableTextboxes();", True)

        btnFac.Enabled = False
        lblMsg4.Visible = False
        lblMsg4.Text = String.Empty
        lblMsg.Visible = False
        lblMsg.Text = String.Empty

        ' UpdatingRfcAsync stores the e-mail, RFC and uso CFDI in Session, and FacturarAsync reads
        ' them from there, so these two calls must stay in this order.
        If Await UpdatingRfcAsync() Then
            Await FacturarAsync()
        End If

        Page.ClientScript.RegisterStartupScript(Me.GetType(), "EnableTextboxesScript", "enableTextboxes();", True)

    End Sub

    ''' <summary>
    ''' Sends the form as an RfcNewClientData through PUT rfcclientes/{rfc}, which serves both new
    ''' and existing customers. Returns True only for a 2xx reply whose count is above zero.
    ''' Otherwise it shows "Error al grabar rfc" (with the status for non-2xx replies), shows
    ''' lblMsg2, re-enables btnFac and returns False.
    ''' </summary>
    Private Async Function UpdatingRfcAsync() As Task(Of Boolean)
        WriteLog("Actualizando datos de cliente...")
        Dim regFiscal As String
        regFiscal = Me.cmbRegimenFiscal.SelectedItem.Text
        Dim indice As Integer
        ' The description is the dropdown text after the code: text "601 General" with value "601"
        ' leaves "General". When the code does not appear in the text, the whole text is kept.
        indice = regFiscal.IndexOf(Me.cmbRegimenFiscal.SelectedValue, StringComparison.Ordinal)
        If indice >= 0 Then regFiscal = regFiscal.Substring(indice + Me.cmbRegimenFiscal.SelectedValue.Length).Trim


        Dim cfdiRFiscal As New RegimenFiscal
        cfdiRFiscal.Descripcion = regFiscal
        cfdiRFiscal.c_RegimenFiscal = Me.cmbRegimenFiscal.SelectedValue

        Dim solicitud As New RfcNewClientData

        solicitud.colonia = txtCol.Text.Trim.ToUpper
        solicitud.rfc = txtRfc.Text.Trim.ToUpper
        solicitud.nombre = txtNom.Text.Trim.ToUpper
        solicitud.estado = txtEdo.Text.Trim.ToUpper
        solicitud.municipio = txtMun.Text.Trim.ToUpper
        solicitud.pais = txtPai.Text.Trim.ToUpper
        solicitud.email = txtEma.Text.Trim.ToLower
        solicitud.calle = txtDom.Text.Trim.ToUpper
        solicitud.ciudad = txtCiu.Text.Trim.ToUpper
        ' The street number and postal code are sent as typed, without trimming or case change.
        solicitud.numero = txtNum.Text
        solicitud.cc = String.Empty

        solicitud.codigoPostal = txtCp.Text
        solicitud.regimenFiscal = cfdiRFiscal

        'Guardando para uso posterior
        Session("email") = txtEma.Text.Trim.ToLower
        ' The RFC stored here is also the one the PUT path below uses.
        Session("rfc") = txtRfc.Text.ToUpper.Trim

        ' Session keys ignore case, so "usoCFDI" here is the same entry that FacturarAsync reads
        ' as "usocfdi".
        Session("usoCFDI") = cmbUsoCfdi.SelectedValue


        Dim cliente As HttpClient = HttpClientSingleton.Instance
        Dim Task_GetResp As HttpResponseMessage = New HttpResponseMessage

        'Alta de nuevo cliente
        Dim content As HttpContent
        content = New StringContent(JsonConvert.SerializeObject(solicitud, Formatting.Indented),
                Encoding.UTF8, "application/json")
        content.Headers.ContentType = New MediaTypeHeaderValue("application/json")
        Try
            Task_GetResp = Await cliente.PutAsync("rfcclientes/" & Session("rfc"), content)

        Catch ex1 As WebException
            WriteLog(cliente.BaseAddress.PathAndQuery & " httpclient webexception. - " & ex1.Message, "ERROR")
        Catch ex As Exception
            WriteLog(cliente.BaseAddress.PathAndQuery & " httpclient exception. - " & ex.Message, "ERROR")
        End Try
        Dim SeGuardoBienElCliente As Boolean = False
        If Not IsNothing(Task_GetResp.Content) Then
            Dim vString As String
            vString = Await Task_GetResp.Content.ReadAsStringAsync()

            Dim addResponse As RfcClientResponse
            addResponse = New RfcClientResponse
            ' An empty or non-JSON body keeps the freshly created RfcClientResponse instead of
            ' failing the step.
            If Not String.IsNullOrEmpty(vString) Then
                addResponse = Leer_Json(vString, addResponse)
            End If

            If Task_GetResp.IsSuccessStatusCode Then
                If CDbl(addResponse.count) > 0 Then
                    SeGuardoBienElCliente = True
                End If
            Else
                Dim strError2 As String = String.Empty
                ' The back end's message goes only to the log. The user sees the status instead,
                ' for example "Error al grabar rfc 400 Bad Request".
                If Not String.IsNullOrEmpty(addResponse.msg) Then strError2 = addResponse.msg & " "
                WriteLog("Error al grabar rfc " & strError2 & Task_GetResp.StatusCode & " " & Task_GetResp.ReasonPhrase, "ERROR")
                lblMsg4.Visible = True
                lblMsg4.Text = "Error al grabar rfc " & Task_GetResp.StatusCode & " " & Task_GetResp.ReasonPhrase
                lblMsg2.Visible = True
                btnFac.Enabled = True
                Return False
            End If
        End If

        ' Covers a 2xx reply with a zero count, as well as the case where no reply arrived at all.
        If Not SeGuardoBienElCliente Then
            lblMsg4.Visible = True
            lblMsg4.Text = "Error al grabar rfc"
            lblMsg2.Visible = True
            btnFac.Enabled = True
        End If
        Return SeGuardoBienElCliente
    End Function

    ''' <summary>
    ''' Requests the invoice through POST rfcfacturar, using the RFC, e-mail, note and uso CFDI held
    ''' in Session. On a 2xx reply, Finalizar resets the form, GetPdfXml zips the returned PDF and
    ''' XML for HyperLink_Pdf, and the flow's Session keys are cleared. On a non-2xx reply the form
    ''' stays as it is, showing the back end's message (or the HTTP status when there is none), with
    ''' btnFac enabled for another try.
    ''' </summary>
    Private Async Function FacturarAsync() As Task
        WriteLog("Generando factura...")
        Dim solicitud As New RfcFacturarTicket

        solicitud.rfc = Session("rfc")
        solicitud.correo = Session("email")
        solicitud.nota = Session("ticket")
        solicitud.usoCFDI = Session("usocfdi")

        Dim cliente As HttpClient = HttpClientSingleton.Instance
        Dim Task_GetResp As HttpResponseMessage = New HttpResponseMessage
        Dim content As HttpContent
        content = New StringContent(JsonConvert.SerializeObject(solicitud, Formatting.Indented),
                Encoding.UTF8, "application/json")
        content.Headers.ContentType = New MediaTypeHeaderValue("application/json")
        Try
            Task_GetResp = Await cliente.PostAsync("rfcfacturar", content)

        Catch ex1 As WebException
            WriteLog(cliente.BaseAddress.PathAndQuery & " httpclient webexception. - " & ex1.Message, "ERROR")
        Catch ex As Exception
            WriteLog(cliente.BaseAddress.PathAndQuery & " httpclient exception. - " & ex.Message, "ERROR")
        End Try
        If Not IsNothing(Task_GetResp.Content) Then
            Dim vString As String
            vString = Await Task_GetResp.Content.ReadAsStringAsync()

            Dim respFactura As New RespFactura
            ' The back end's msg is shown whatever the status, so a failure it explains reaches
            ' the user directly.
            If Not String.IsNullOrEmpty(vString) Then
                respFactura = Leer_Json(vString, respFactura)
                lblMsg.Visible = True
                lblMsg.Text = respFactura.msg
                WriteLog("Respuesta: " & respFactura.msg)
            End If
            If Task_GetResp.IsSuccessStatusCode Then
                ' Finalizar hides both download links, so HyperLink_Pdf is filled and shown only
                ' after that call.
                Finalizar()
                btnReg.Visible = False
                Session("filename") = respFactura.fileName
                ' Same numbering as in btnSku_Click: the series plus the folio padded to eight
                ' digits.
                Dim nfactura As String = respFactura.serie & respFactura.folio.ToString.PadLeft(8, "0")
                WriteLog("Nota facturada con exito, Factura: " & nfactura)
                Dim archivo As String = GetPdfXml(respFactura.pdfFile64, respFactura.xmlFile64, respFactura.fileName, nfactura)

                WriteLog("Se genero el archivo " & archivo)
                HyperLink_Pdf.Text = "Descargar factura Pdf y Xml"
                HyperLink_Pdf.NavigateUrl = New Uri(Request.Url, "Docs/").ToString + HttpUtility.UrlPathEncode(archivo)
                HyperLink_Pdf.Visible = Not String.IsNullOrEmpty(archivo)
            Else 'Result Exception Else
                ' The HTTP status is shown only when the back end sent no message of its own.
                If String.IsNullOrEmpty(lblMsg.Text) Then
                    lblMsg.Text = "Error al facturar CFDI " & Task_GetResp.StatusCode & " " & Task_GetResp.ReasonPhrase
                End If
                HyperLink_Pdf.Visible = False
                btnFac.Enabled = True
                Exit Function
            End If

            ' After success the page is ready for a new ticket; the cancel button stays available
            ' and focus returns to the ticket box.
            btnCanc.Visible = True
            SkuSearchButton.Enabled = True
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "SetFocus", "document.getElementById('" + txtSku.ClientID + "').focus();", True)
            'Borrar de sesion 
            Session("rfc") = String.Empty
            Session("email") = String.Empty
            Session("ticket") = String.Empty
            Session("usocfdi") = String.Empty
            Session("filename") = String.Empty
        Else
            ' No reply at all: the error goes to lblMsg4 and lblMsg2, and the form stays filled so
            ' the user can retry.
            WriteLog("Error al facturar cfdi " & Task_GetResp.StatusCode & " " & Task_GetResp.ReasonPhrase, "ERROR")
            lblMsg4.Visible = True
            lblMsg4.Text = "Error al facturar cdfi " & Task_GetResp.StatusCode & " " & Task_GetResp.ReasonPhrase
            lblMsg2.Visible = True
            btnFac.Enabled = True
        End If

    End Function

End Class
