<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="CashCollectionPrint.aspx.vb" Inherits="Insurance_CashCollectionPrint" %>

<!DOCTYPE html>
<html>
<head>
    <title>Cash Collection Receipt</title>
    <style type="text/css">
        @media print { .noprint { display: none; } }
    </style>
</head>
<body>
    <form id="form1" runat="server">
        <h3 class="noprint"><span id="spTitle" runat="server"></span></h3>
        <img id="imgDotMatrix" runat="server" alt="" />
        <input type="hidden" id="hfopcslno" runat="server" />
        <input type="hidden" id="hidPatientIDOPB" runat="server" />
        <input type="hidden" id="hdncurrency" runat="server" value="Rupees" />
        <input type="button" id="btPrint" runat="server" class="noprint" value="Print" onclick="window.print();" />
        <div id="PrintAreaDiv" runat="server"></div>
    </form>
</body>
</html>
