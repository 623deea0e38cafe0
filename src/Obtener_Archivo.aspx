<%@ Page Language="C#" AutoEventWireup="false" Inherits="FacturacionWeb.Obtener_Archivo" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Obtener archivo</title>
</head>
<body>
    <form id="form1" runat="server">
    </form>
</body>
</html>
