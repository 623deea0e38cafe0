<%@ Page Language="C#" AutoEventWireup="false" Async="true" Inherits="FacturacionWeb._Default" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>Facturación electrónica</title>
    <script type="text/javascript">
        function cambiarTextboxes(deshabilitar) {
            var campos = document.querySelectorAll("input[type=text], select");
            for (var i = 0; i < campos.length; i++) { campos[i].readOnly = deshabilitar; }
        }
        function disableTextboxes() { cambiarTextboxes(true); }
        function enableTextboxes() { cambiarTextboxes(false); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <h2><asp:Label ID="Label1" runat="server" Text="Facturación electrónica" /></h2>
                <h3><asp:Label ID="lblNomEmp" runat="server" /></h3>
                <p>
                    <asp:Label ID="Label2" runat="server" Text="Obtenga la factura de su compra." />
                    <asp:LinkButton ID="LinkButton1" runat="server" Text="Inicio" OnClientClick="location.href = 'Default.aspx'; return false;" />
                </p>
                <p>
                    <asp:Label ID="lblMsg6" runat="server" ForeColor="Red" />
                    <asp:HyperLink ID="HyperLink_Archivo" runat="server" />
                </p>
                <table>
                    <tr>
                        <td><asp:Label ID="lblSku" runat="server" Text="Número de nota:" /></td>
                        <td><asp:TextBox ID="txtSku" runat="server" MaxLength="20" /></td>
                        <td>
                            <asp:Image ID="imgSku" runat="server" AlternateText="Nota" />
                            <asp:Label ID="lblSku2" runat="server" Text="Escriba el número de nota de su ticket" />
                            <asp:Button ID="SkuSearchButton" runat="server" Text="Buscar nota" />
                        </td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblSub" runat="server" Text="Subtotal:" /></td>
                        <td><asp:TextBox ID="txtSub" runat="server" /></td>
                        <td>
                            <asp:Image ID="imgCodBar" runat="server" AlternateText="Código de barras" />
                            <asp:Image ID="SkuStatusImage" runat="server" AlternateText="Estado" />
                            <asp:Label ID="lblMsg7" runat="server" Text="El número de nota está impreso en su ticket" />
                        </td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblIva" runat="server" Text="IVA:" /></td>
                        <td><asp:TextBox ID="txtIva" runat="server" /></td>
                        <td><asp:Label ID="lblMsg8" runat="server" ForeColor="Red" Text="RFC no válido" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblTot" runat="server" Text="Total:" /></td>
                        <td><asp:TextBox ID="txtTot" runat="server" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblRfc" runat="server" Text="RFC:" /></td>
                        <td><asp:TextBox ID="txtRfc" runat="server" MaxLength="13" /></td>
                        <td>
                            <asp:Image ID="imgRfc" runat="server" AlternateText="RFC" />
                            <asp:Label ID="RfcCaptionLabel" runat="server" Text="Escriba su RFC" />
                            <asp:Button ID="RfcSearchButton" runat="server" Text="Buscar RFC" />
                        </td>
                    </tr>
                    <tr>
                        <td colspan="3">
                            <asp:Label ID="lblMsg4" runat="server" ForeColor="Blue" />
                            <asp:Label ID="lblMsg2" runat="server" ForeColor="Red" Text="Revise sus datos e intente de nuevo" />
                        </td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblNom" runat="server" Text="Nombre o razón social:" /></td>
                        <td><asp:TextBox ID="txtNom" runat="server" /></td>
                        <td><asp:Label ID="lblNomErr" runat="server" ForeColor="Red" Text="*" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblDom" runat="server" Text="Calle:" /></td>
                        <td><asp:TextBox ID="txtDom" runat="server" /></td>
                        <td><asp:Label ID="lblDomErr" runat="server" ForeColor="Red" Text="*" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblNum" runat="server" Text="Número:" /></td>
                        <td><asp:TextBox ID="txtNum" runat="server" /></td>
                        <td><asp:Label ID="lblNumErr" runat="server" ForeColor="Red" Text="*" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblCol" runat="server" Text="Colonia:" /></td>
                        <td><asp:TextBox ID="txtCol" runat="server" /></td>
                        <td><asp:Label ID="lblColErr" runat="server" ForeColor="Red" Text="*" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblCiu" runat="server" Text="Ciudad:" /></td>
                        <td><asp:TextBox ID="txtCiu" runat="server" /></td>
                        <td><asp:Label ID="lblCiuErr" runat="server" ForeColor="Red" Text="*" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblCp" runat="server" Text="Código postal:" /></td>
                        <td><asp:TextBox ID="txtCp" runat="server" MaxLength="5" /></td>
                        <td><asp:Label ID="lblCpErr" runat="server" ForeColor="Red" Text="*" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblEdo" runat="server" Text="Estado:" /></td>
                        <td><asp:TextBox ID="txtEdo" runat="server" /></td>
                        <td><asp:Label ID="lblEdoErr" runat="server" ForeColor="Red" Text="*" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblMun" runat="server" Text="Municipio:" /></td>
                        <td><asp:TextBox ID="txtMun" runat="server" /></td>
                        <td><asp:Label ID="lblMunErr" runat="server" ForeColor="Red" Text="*" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblPai" runat="server" Text="País:" /></td>
                        <td><asp:TextBox ID="txtPai" runat="server" /></td>
                        <td><asp:Label ID="lblPaiErr" runat="server" ForeColor="Red" Text="*" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblEma" runat="server" Text="Correo electrónico:" /></td>
                        <td><asp:TextBox ID="txtEma" runat="server" /></td>
                        <td><asp:Label ID="lblEmaErr" runat="server" ForeColor="Red" Text="*" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblRegimenFiscal" runat="server" Text="Régimen fiscal:" /></td>
                        <td><asp:DropDownList ID="cmbRegimenFiscal" runat="server" /></td>
                        <td><asp:Label ID="lblEmaErr0" runat="server" ForeColor="Red" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblUsoCfdi" runat="server" Text="Uso del CFDI:" /></td>
                        <td><asp:DropDownList ID="cmbUsoCfdi" runat="server" /></td>
                        <td><asp:Label ID="lblEmaErr1" runat="server" ForeColor="Red" /></td>
                    </tr>
                </table>
                <p>
                    <asp:Button ID="btnFac" runat="server" Text="Facturar" />
                    <asp:Image ID="imgFac" runat="server" AlternateText="Factura" />
                    <asp:Label ID="lblMsg3" runat="server" Text="Verifique sus datos antes de facturar" />
                </p>
                <p>
                    <asp:Label ID="lblMsg" runat="server" ForeColor="Blue" />
                    <asp:HyperLink ID="HyperLink_Pdf" runat="server" />
                </p>
                <p>
                    <asp:Image ID="Image1" runat="server" AlternateText="Logotipo" />
                    <asp:Label ID="LblVer" runat="server" />
                    <asp:Button ID="btnReg" runat="server" Text="Otro RFC" />
                    <asp:Button ID="btnCanc" runat="server" Text="Cancelar" />
                    <asp:Button ID="Button_Salir" runat="server" Text="Salir" OnClientClick="window.open('', '_self', '');window.close();return false;" />
                </p>
            </ContentTemplate>
        </asp:UpdatePanel>
        <asp:UpdateProgress ID="UpdateProgress1" runat="server" AssociatedUpdatePanelID="UpdatePanel1">
            <ProgressTemplate>Procesando, espere por favor...</ProgressTemplate>
        </asp:UpdateProgress>
    </form>
</body>
</html>
