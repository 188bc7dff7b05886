<%@ Page Language="C#" AutoEventWireup="false" Inherits="Inventory_Report_CRReportReceiveFromTransfer" %>
<%@ Register Assembly="CrystalDecisions" Namespace="CrystalDecisions.Web" TagPrefix="CR" %>
<!DOCTYPE html>
<html>
<head><title>Receive from transfer</title></head>
<body>
    <form id="form1" runat="server">
        <CR:CrystalReportViewer ID="CrReport" runat="server" />
    </form>
</body>
</html>
