<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="TrackChart.aspx.vb" Inherits="TrackChart" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head>
    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="chartmovement" runat="server">
    <asp:GridView ID="grdMovement" runat="server" CssClass="CommonTable" AutoGenerateColumns="false" GridLines="None"
        CellSpacing="0" CellPadding="0" Style="width: 100%; box-sizing: border-box" ShowHeader="true" HeaderStyle-CssClass="TableHead"
        RowStyle-CssClass="TableRow FS11 RwData" ShowHeaderWhenEmpty="true">
        <Columns>
            <asp:TemplateField HeaderText="Sl#" HeaderStyle-HorizontalAlign="Left" HeaderStyle-Width="3%" ItemStyle-Width="3%">
                <ItemTemplate>
                    <%# Container.DataItemIndex + 1%>
                </ItemTemplate>
            </asp:TemplateField>
            <asp:TemplateField HeaderText="Moved On" HeaderStyle-HorizontalAlign="Left">
                <ItemTemplate>
                    <asp:Label ID="lblMoveDate" runat="server" Text='<%# CDate(Container.DataItem("CMC_MOVEDATE")).ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)%>'></asp:Label>
                </ItemTemplate>
            </asp:TemplateField>
            <asp:TemplateField HeaderText="Moved To" HeaderStyle-HorizontalAlign="Left">
                <ItemTemplate>
                    <asp:Label ID="lblLocation" runat="server" Text='<%# Container.DataItem("CMC_LOCATION")%>'></asp:Label>
                </ItemTemplate>
            </asp:TemplateField>
        </Columns>
    </asp:GridView>
    </form>
</body>
</html>
