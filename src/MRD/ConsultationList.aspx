<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="ConsultationList.aspx.vb" Inherits="ConsultationList" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet" />
    <link href="../css/EMRPatientRecord.css" rel="stylesheet" type="text/css" />
    <link href="../css/NSStyle.css" rel="stylesheet" type="text/css" />
    <link href="../CSS/jquery.datetimepicker.css" rel="stylesheet" type="text/css" />
    <script src="../scripts/jquery-1.9.1.js" type="text/javascript"></script>
    <script src="../scripts/jquery.dataTables.js" type="text/javascript"></script>
    <script src="../scripts/jquery.popupWindow.js" type="text/javascript"></script>
    <script src="../scripts/json2.js" type="text/javascript"></script>
    <script src="../js/jquery.datetimepicker.js" type="text/javascript"></script>
    <script src="../scripts/EMRScripts/MRD/ConsultationList.js?ver=1.2" type="text/javascript"></script>

    <script>
        $(document).ready(function () {
            $("#<%=Session("MRDOutletCode")%>").addClass('focus_menu');
        });
        $('.track').popupWindow({
            windowURL: '../OP/TrackChart.aspx',
            windowName: '_blank',
            scrollbars: true,
            height: 400,
            width: 800

        });

    </script>
    <script type="text/javascript">

        var gridid = '<%=grdChartList.ClientID %>';
        var comboOption;
        var fromdate = '<%=DateTime.Now.ToString("dd/MM/yyyy hh:mm tt", System.Globalization.CultureInfo.InvariantCulture)%>';
        var fromdatesel = '<%=DateTime.Now.AddMinutes(15).ToString("dd/MM/yyyy hh:mm tt", System.Globalization.CultureInfo.InvariantCulture)%>';
        var Todate = '<%=DateTime.Now.AddMinutes(15).ToString("dd/MM/yyyy hh:mm tt", System.Globalization.CultureInfo.InvariantCulture)%>';
    </script>

    <style type="text/css">
        .divLoadMessage
        {
            position: absolute;
            z-index: 1000;
            top: 0;
            bottom: 0;
            right: 0;
            left: 0;
            background: white;
        }
        .divLoadStatus
        {
            position: absolute;
            top: 45%;
            width: 100%;
        }
        .divLoadStatus
        {
            text-align: center;
            font-weight: bold;
            font-style: italic;
            font-size: 4.75em;
            color: Teal;
        }
        .progressbar .ui-progressbar-value
        {
            background: #BBFFD0;
            height: 19px;
        }
        .auto-style1 {
            width: auto;
        }
    </style>
</head>
<body>
    <form id="consulationlist" runat="server" style="overflow-y: hidden">
    <asp:ScriptManager ID="ScriptManager1" runat="server" EnablePartialRendering="true">
    </asp:ScriptManager>
    <asp:UpdateProgress ID="divLoadMessage" runat="server">
        <ProgressTemplate>
            <div class="divLoadStatus">
                Processing.. Please Wait...</div>
        </ProgressTemplate>
    </asp:UpdateProgress>
    <div id="PageHead" style="width: 100%;">
        <div class="Content" style="width: 100%;">
        <asp:UpdatePanel ID="UpdatePanel2" runat="server">
        <ContentTemplate>
            <div id="SummaryDiv" class="LGBorder LGShadow" runat="server" style="width: 100%;
                padding: 2px !important; box-sizing: border-box; margin-top: 22px">
                <table style="width: 100%;">
                    <tr>
                        <td style="width: 65%;">
                            <div>
                            <label id="lblptno" runat="server" style="font-weight: bold;">
                                        Patient ID
                                    </label>
                                    <input type="text" id="txtptno" runat="server" name="txtptno" style="margin-top: 3px;
                                        width: 97px;" maxlength="10" />
                                    <input type="checkbox" id="ChkDate" runat="server"  name="ChkDate" style="margin-top: 7px; position: absolute; display: none;" class="datesearch" checked="true" />
                                    <label id="LalReqOrApr" runat="server" style="font-weight: bold; margin-left: 1px;">
                                        </label>
                                        <label id="lbldate" runat="server" style="font-weight: bold; margin-left: 5px;">
                                            From Date
                                        </label>
                                        <input type="text" id="txtReqFrom" runat="server" name="txtReqFrom" placeholder="dd/mm/yyyy hh:mm tt"
                                            style="margin-top: 3px; width: 130px;" maxlength="15" readonly="readonly" />
                                        <label id="Label1" runat="server" style="font-weight: bold; margin-left: 5px;">
                                            To Date
                                        </label>
                                        <input type="text" id="txtReqTo" runat="server" name="txtReqTo" placeholder="dd/mm/yyyy hh:mm tt"
                                            style="margin-top: 3px; width: 130px;" maxlength="15" readonly="readonly" />
                                    <label id="lblDoctor" runat="server" style="font-weight: bold;">
                                            Doctor
                                        </label>
                                        <input type="text" id="txtDoctor" runat="server" placeholder="Select Doctor" style="width: 77%;" />
                                    </div>
                                    <input type="hidden" id="hidDocCode" runat="server" value="" />
                                    <input type="hidden" id="hdnslno" runat="server" />
                                    <input type="hidden" id="hdnptid" runat="server" />
                                </td>
                                <td style="width: 5%;">
                                    <asp:Button ID="btnShow" runat="server" CssClass="NewButton" Text="Show" Style="width: 80px;" UseSubmitBehavior="false" />
                                </td>
                                
                                <td style="text-align: center; width: 5%; display: none;">
                                    <input type="radio" id="optChartout" runat="server" name="optop" class="opt" checked="true" />
                                   
                                </td>
                                <td style="width: 5%">
                                </td>
                    </tr>
                </table>
                <div>
                    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
                        <ContentTemplate>
                            <div id="DivPatLst" style="width: 100%; box-sizing: border-box">
                                <asp:GridView ID="grdChartList" runat="server" AllowPaging="false" PagerSettings-Mode="NumericFirstLast"
                                    PageSize="14" CssClass="CommonTable dataTable" AutoGenerateColumns="false" GridLines="None"
                                    CellSpacing="0" SortedAscendingCellStyle-BorderColor="Black" CellPadding="0" Style="width: 100%; box-sizing: border-box"
                                    ShowHeader="true" HeaderStyle-CssClass="TableHead" RowStyle-CssClass="TableRow FS11 RwData"
                                    ShowHeaderWhenEmpty="true" ViewStateMode="Enabled" PagerStyle-CssClass="pgr" PagerSettings-Position="Bottom">
                                    <Columns>
                                        <asp:TemplateField HeaderText="Sl#" HeaderStyle-HorizontalAlign="Left" HeaderStyle-Font-Bold="true"
                                            HeaderStyle-Width="3%" ItemStyle-Width="3%">
                                            <ItemTemplate>
                                                <%# Container.DataItemIndex + 1%>
                                            </ItemTemplate>
                                        </asp:TemplateField>
                                        <asp:TemplateField HeaderText="Request Date" HeaderStyle-HorizontalAlign="Left" HeaderStyle-Font-Bold="true">
                                            <ItemTemplate>
                                                <asp:Label ID="lblRequestDate" runat="server" Text='<%# CDate(Container.DataItem("Reqdate")).ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)%>'></asp:Label>
                                                <input type="hidden" id="hidRRlNo" runat="server" value='<%# Container.DataItem("SLNO")%>' />
                                                <input type="hidden" id="hidDoCode" runat="server" value='<%# Container.DataItem("DOCODE")%>' />
                                                <input type="hidden" id="ChkPrinthide" value="Y" runat="server" class="PrintCheck" />
                                            </ItemTemplate>
                                        </asp:TemplateField>
                                        <asp:TemplateField HeaderText="Patient ID" HeaderStyle-HorizontalAlign="Left" HeaderStyle-Font-Bold="true">
                                            <ItemTemplate>
                                                <asp:Label ID="lblPatientId" runat="server" Font-Size="12px"
                                                    Text='<%# Container.DataItem("PTNO")%>'></asp:Label>
                                                <input type="hidden" id="hidPtNODup" value='<%# Container.DataItem("PTNO")%>'
                                                    runat="server" />
                                            </ItemTemplate>
                                        </asp:TemplateField>
                                        <asp:TemplateField HeaderText="Patient Name" HeaderStyle-HorizontalAlign="Left" HeaderStyle-Font-Bold="true">
                                            <ItemTemplate>
                                                <asp:Label ID="lblPatientName" runat="server" Font-Size="12px"
                                                    Text='<%# Container.DataItem("PTNAME")%>'></asp:Label>
                                            </ItemTemplate>
                                        </asp:TemplateField>
                                        <asp:TemplateField HeaderText="Type" HeaderStyle-HorizontalAlign="Left" HeaderStyle-Font-Bold="true">
                                            <ItemTemplate>
                                                <asp:Label ID="lblptype" runat="server" Text='<%# Container.DataItem("PTC_DESC")%>'></asp:Label>
                                            </ItemTemplate>
                                        </asp:TemplateField>
                                        <asp:TemplateField HeaderText="Requested By" HeaderStyle-HorizontalAlign="Left" ItemStyle-HorizontalAlign="Left"
                                            HeaderStyle-Font-Bold="true">
                                            <ItemTemplate>
                                                <asp:Label ID="lblRequestedBy" runat="server" Text='<%# Container.DataItem("REQBY")%>'></asp:Label>
                                            </ItemTemplate>
                                        </asp:TemplateField>
                                        <asp:TemplateField HeaderText="Session" HeaderStyle-HorizontalAlign="Left" ItemStyle-HorizontalAlign="Left"
                                            HeaderStyle-Font-Bold="true">
                                            <ItemTemplate>
                                                <asp:Label ID="lblSession" runat="server" Text='<%# Container.DataItem("SESION")%>'></asp:Label>
                                            </ItemTemplate>
                                        </asp:TemplateField>
                                        <asp:TemplateField HeaderText="Token" HeaderStyle-HorizontalAlign="Left" ItemStyle-HorizontalAlign="Left"
                                            HeaderStyle-Font-Bold="true">
                                            <ItemTemplate>
                                                
                                                <asp:Label ID="lblToken" runat="server" Text='<%# IIf(Container.DataItem("OPC_TOKEN_CHK") = "Y", Container.DataItem("TOKEN"), Container.DataItem("TSLNO"))%>'></asp:Label>
                                            </ItemTemplate>
                                        </asp:TemplateField>
                                        <asp:TemplateField HeaderText="Info" HeaderStyle-HorizontalAlign="Left" ItemStyle-HorizontalAlign="Left"
                                            ItemStyle-CssClass="hidecolum" HeaderStyle-CssClass="hidecolum" HeaderStyle-Font-Bold="true">
                                            <ItemTemplate>
                                                
                                                <%# IIf(IsDBNull(Container.DataItem("BK_SLNO")) OrElse Container.DataItem("BK_SLNO") = 0, "", "<img id='Img1' src='../Img/Appointment.png' alt='' title='Appointment' style='padding: 0px;cursor: default;width:16px;'  class='Hideinfo'/>")%>
                                                <%# IIf(IsDBNull(Container.DataItem("BK_SLNO")) OrElse Container.DataItem("BK_SLNO") = 0, "<img id='Img2' src='../Img/visit.png' alt='' title='Direct Visit' style='padding: 0px;cursor: default;width:16px;'  class='Hideinfo'/>", "")%>
                                                <asp:Label ID="lblCrossConsult" runat="server" Style="background: rgb(139, 215, 139);
                                                    color: white;" Text='<%# IIf(Container.DataItem("REFDOCODE") = "N", "", "Cross")%>'></asp:Label>
                                                <asp:Label ID="lblMLC" runat="server" Style="background: rgb(249, 102, 107); color: white;" Text='<%# IIf(Container.DataItem("mlc") = "Y", "MLC", "")%>'></asp:Label>
                                                <%# IIf(Container.DataItem("EMERGENCY") = "Y", "<img id='lblEmergency' src='../Img/emergency.png' alt='' title='Emergency' style='padding: 0px;cursor: default;width:16px;'  class='Hideinfo'/>", "")%>
                                                <%# IIf(Container.DataItem("VISITCANCEL") = "Y", "<img id='lblVisitCancel' src='../Img/Clear.png' alt='' title='Visit Cancelled' style='padding: 0px;cursor: default;width:16px;' class='Hideinfo' />", "")%>
                                                <%# IIf(Container.DataItem("MultipleVisit") = "Y", "<img id='ImgMultiplevisit' src='../Img/MultipleVisit.png' alt='' title='Multiple visit' style='padding: 0px;cursor: default;width:16px;' class='Hideinfo' />", "")%>
                                                <%# IIf(Container.DataItem("PatType") = "N", "<img id='ImgNewPatinet' src='../Img/newpatient.png' alt='' title='New Patient' style='padding: 0px;cursor: default;width:16px;' class='Hideinfo' />", "")%>
                                                <%# IIf(Container.DataItem("PTC_SCANNED") = "N", "", "<img src='../Img/Attach.png' alt='' title=' Scanned File' style='padding: 0px;cursor: default;'  />")%>
                                            </ItemTemplate>
                                        </asp:TemplateField>
                                        <asp:TemplateField ItemStyle-CssClass="ItemHeight" HeaderStyle-Width="20px" ItemStyle-Width="20px"
                                            HeaderStyle-Font-Bold="true" HeaderStyle-HorizontalAlign="Left" ItemStyle-HorizontalAlign="Left"
                                            HeaderText="">
                                            <ItemTemplate>
                                                <input type="hidden" id="hdnchkinslno" runat="server" value='<%# Container.DataItem("CHECKINSLNO")%>' />
                                                <%# IIf(Container.DataItem("CHECKINSLNO").ToString = "", "", "<img  id='trackchart' class='track' src='../Img/trackchart.png' title='Click to Track Chart' style='cursor: pointer; margin-right:5px;' />")%>
                                            </ItemTemplate>
                                        </asp:TemplateField>
                                    </Columns>
                                    <SelectedRowStyle BackColor="AliceBlue" />
                                </asp:GridView>
                            </div>
                            
                            <div id="CallingPage" style="display: none">
                                <iframe id="iFrameGraphPage1" runat="server" class="frame" style="display: none;
                                    width: 99%; min-width: 99%;"></iframe>
                                <iframe id="CallingPageDiv" style="width: 700px; height: 600px; border: 0px; display: none;
                                    z-index: 1000"></iframe>
                                <input type="hidden" id="Hidden1" runat="server" />
                            </div>
                            <div id="divchartmove" runat="server" style="display: none; position: absolute; top: 10%;
                                left: 10%; width: 77%; height: 90%; background-color: rgb(240, 240, 240);" class="LGBorder LGShadow overlay">
                                <div class="FL LGFRAME">
                                    <div class="FL LGTITLE">
                                        Chart Movement</div>
                                </div>
                                <iframe id="iFrameGraphPage" runat="server"></iframe>
                                
                            </div>
                        </ContentTemplate>
                    </asp:UpdatePanel>
                </div>
            </div>
            <div class="auto-style1">
                <input type="hidden" id="hdnchkouttype" runat="server" />
                <input type="button" id="btnload" runat="server" class="NewButton" style="display: none;" />
                <input type="button" id="btnchkoutlet" runat="server" class="NewButton" style="display: none;" />
                <input type="button" id="btngrph" runat="server" class="NewButton" style="display: none;" />
                <input type="hidden" id="hdnseldoc" runat="server" />
                <button type="button" id="btnwindowClose" class="NewButton" accesskey="o">
                    Close [Alt+O]</button>
            </div>
        </ContentTemplate>
        <Triggers>
            <asp:AsyncPostBackTrigger ControlID="btnShow" />
            <asp:AsyncPostBackTrigger ControlID="btnload" EventName="ServerClick" />
            <asp:AsyncPostBackTrigger ControlID="btnchkoutlet" EventName="ServerClick" />
            <asp:AsyncPostBackTrigger ControlID="btngrph" EventName="ServerClick" />
        </Triggers>
        </asp:UpdatePanel>
    </form>
</body>
</html>
