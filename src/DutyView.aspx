<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="DutyView.aspx.vb" Inherits="HK_DutyView" %>

<!doctype html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>Pending Assessment List</title>
    <link href="css/Hkstyle.css" rel="stylesheet" type="text/css" />
    <link rel="shortcut icon" href="../Img/favicon.ico" />
    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet" />
    <link href="../CSS/EMRPatientRecord.css" rel="stylesheet" type="text/css" />
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet" type="text/css" />
    <%= HttpUtility.JavaScriptStringEncode(Request("dpSlno")) %>
    <script src="node_modules/jquery/dist/jquery.min.js" type="text/javascript"></script>
    <script src="DutyView.js" type="text/javascript"></script>
    <script src="node_modules/jquery-ui/jquery-ui.js" type="text/javascript"></script>
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server">
    </asp:ScriptManager>
    <div class="TitleDisplay" style="margin-right: 1%;">
        <span id="spTitle" runat="server">Schedule Detailed View</span>
        
    </div>
    
    <div id="divOverlaymsg" class="ui-widget-overlay ui-front" style="display: none;">
    </div>
    <input type="hidden" id="hdnRights" runat="server" />
    <div id="SummaryDiv" runat="server" style="width: 100%; height: 100%; margin-top: 37px;
        box-sizing: border-box;">
        <asp:UpdatePanel ID="updBTnClick" runat="server">
            <ContentTemplate>
                <input type="button" id="tempDate" style='display: none;' runat="server" />
            </ContentTemplate>
        </asp:UpdatePanel>
        <asp:Panel ID="pan2" runat="server" Style="margin-top: 0px;">
            <asp:UpdateProgress ID="divLoadMessage" runat="server">
                <ProgressTemplate>
                    <div class="divNormalMessage">
                        Processing.. Please Wait...</div>
                </ProgressTemplate>
            </asp:UpdateProgress>
            <asp:UpdatePanel ID="UpdDetailView" runat="server">
                <ContentTemplate>
                    <div class="TitleDisplay" style="margin-right: 1%;">
                        <span id="Span1" runat="server">Schedule Detailed View</span>
                    </div>
                 <select id="cmbEmpInSchedule" name="cmbEmpInSchedule" style="width: 15%;" runat="server"></select>
                   <div id="DivGrid" style=" border: 2px solid #e0e0e0; margin-left: 0px; width: 121%;margin-top:39px;height: 364px;overflow-y:auto;">
                        <asp:Repeater ID="RepDetailView" runat="server">
                            <HeaderTemplate>
                                <table class="GridStyle" style="width: 100%; margin-left: 0%;">
                                    <tbody>
                                        <tr>
                                            <th style="width: 2%;">
                                                <b>Sno</b>
                                            </th>
                                            <th id="thfloor" runat="server" class="trStyle" style="width: 9%;">
                                                <b>Floor</b>
                                            </th>
                                            <th id="thBed" runat="server" class="trStyle" style="width: 10%;">
                                                <b>Scheduled Room</b>
                                            </th>
                                        </tr>
                            </HeaderTemplate>
                            <ItemTemplate>
                                <tr>
                                    <td style="width: 2%;">
                                        <%#Container.ItemIndex + 1%>
                                    </td>
                                    <td class="trStyle" style="width: 10%;">
                                        <%# Convert.ToDateTime(Eval("DPD_SDATE")).ToString("dd/MM/yyyy") %>
                                        <input type="hidden" id="hdnDpDate" runat="server" value='<%# Convert.ToDateTime(Eval("DPD_SDATE")).ToString("dd/MM/yyyy")%>' />
                                        <input type="hidden" id="hdnDpSlno" runat="server" value='<%# Container.DataItem("DP_SLNO")%>' />
                                        <input type="hidden" id="hdnEmpId" runat="server" value='<%# Container.DataItem("EM_CODE")%>' />
                                    </td>
                                    <td id="trempname" runat="server" class="trStyle" style="width: 13%;">
                                        <%#Container.DataItem("EMC_NAME")%>
                                    </td>
                                    <td id="trlocation" runat="server" class="trStyle" style="width: 10%;">
                                        <%#Container.DataItem("Locations")%>
                                    </td>
                                    <td id="trfloor" runat="server" class="trStyle" style="width: 9%;">
                                        <%#Container.DataItem("floor_desc")%>
                                    </td>
                                    <td id="trBed" runat="server" class="trStyle" style="width: 10%;">
                                        <%#Container.DataItem("BedNo")%>
                                    </td>
                                    <td id="trshcname" runat="server" class="trStyle" style="width: 7%;">
                                        <%#Container.DataItem("SHC_NAME")%>
                                    </td>
                                    <td id="trdutytype" runat="server" class="trStyle" style="width: 10%;">
                                        <%#Container.DataItem("DUTYTYPE")%>
                                    </td>
                                    <td id="trdptremark" runat="server" class="trStyle" style="width: 10%;">
                                        <label>
                                            <%#Container.DataItem("REMARKs")%></label>
                                    </td>
                                    <td id="trremark" runat="server" class="trStyle" style="width: 5%;">
                                        <label>
                                            <%#Container.DataItem("DPC_REMARKS")%></label>
                                    </td>
                                    <td id="trempimg" runat="server" class="trStyle" style="width: 2%;">
                                        <asp:ImageButton ID="imBtnDtTra" runat="server" ToolTip="Transfer" title="Click To Transfer Duty"
                                            ImageUrl="~/img/Transfer.png" CssClass="NewButton imgbtn" CommandName="Transfer" class="Legend LGShadow"
                                            CommandArgument='<%# Eval("DP_SLNO").ToString() & "," & Eval("DPD_SDATE", "{0:dd/MM/yyyy}").ToString() & "," & Eval("EM_CODE").ToString() & "," & Eval("EMC_NAME").ToString() & "," & Eval("SHC_NAME").ToString() %>'
                                            Visible='<%# IIf(Container.DataItem("HDC_ONLEAVE") = "Y" Or Container.DataItem("HDC_COMPLETED").ToString() = "Y", False, True) %>'>
                                        </asp:ImageButton>
                                    </td>
                                    <td class="trStyle" style="width: 2%;">
                                        <asp:ImageButton ID="imBtnDtExchange" runat="server" CssClass="NewButton imgbtn" ToolTip="Click To Exchange Duty"
                                            ImageUrl="~/img/Exchange.png" CommandName="Exchange" class="Legend LGShadow "
                                            CommandArgument='<%# Eval("DP_SLNO").ToString() & "," & Eval("DPD_SDATE", "{0:dd/MM/yyyy}").ToString() & "," & Eval("EM_CODE").ToString() & "," & Eval("EMC_NAME").ToString() & "," & Eval("SHC_NAME").ToString() %>'
                                            Visible='<%# IIf(Container.DataItem("HDC_ONLEAVE") = "Y" Or Container.DataItem("HDC_COMPLETED").ToString() = "Y", False, True) %>'></asp:ImageButton>
                                    </td>
                                    <td class="trStyle" style="width: 2%;">
                                        <img class="NewButton BtnLeave imgbtn" data-dpslno='<%# Container.DataItem("DP_SLNO") %>'
                                            data-empname='<%# Container.DataItem("EMC_NAME") %>' data_empcode='<%# Container.DataItem("EM_CODE") %>'
                                            data-shiftcode='<%# Container.DataItem("SH_CODE") %>' data-shift='<%# Container.DataItem("SHC_NAME") %>'
                                            title="Click To mark Leave" data-sheduledate='<%# Convert.ToDateTime(Eval("DPD_SDATE")).ToString("dd/MM/yyyy") %>'
                                            src="../img/Leave.png" <%#IIf(Container.DataItem("HDC_COMPLETED").ToString()="Y","style='display:none;'","")%> /><br />
                                    </td>
                                    <td class="trStyle" style="width: 6%; text-align: center;">
                                        <input id="ChkCompleted" type="checkbox" class="ComplRights" runat="server" style="display:none;" />
                                        <input id="hdnCompleted" type="hidden" runat="server" value='<%# Container.DataItem("HDC_COMPLETED").ToString()%>' />
                                        <label class="lblCompleted"  style="display:none;"><%#IIf(Container.DataItem("HDC_COMPLETED").ToString()="Y","Completed","")%></label>
                                    </td>
                                </tr>
                            </ItemTemplate>
                            <FooterTemplate>
                                </tbody> </table>
                            </FooterTemplate>
                        </asp:Repeater>
                    </div>
                
                   <!--mdl_rigt_cntnt_div-->
                
                <div id="divTransfer" class="modaldialog-main" style="display:none;">
            
        <div id="divTransferContent">

                        <div class="divTitle">
                Duty Transfer
            </div>
                    <div style="Height:255px;">
                        <div class="TitleDisplay" style="margin-top:29px;">
                            <div class="popdivIndStyle" style="margin-top:7px;">
                                Transfer :
                                <asp:Label ID="lblEmployee" runat="server" Style="margin-left: 44px;"></asp:Label>
                            </div>
                            <div class="popdivIndStyle">
                                Schedule Date:
                                <asp:Label ID="lblTranferDate" runat="server" Style="margin-left: 19px;"></asp:Label>
                            </div>
                            <div class="popdivIndStyle">
                                Schedule Shift:
                                <asp:Label ID="lblShift" runat="server" Style="margin-left: 20px;"></asp:Label>
                                <select id="CmbShiftSch" runat="server" style="margin-left: 19px; width: 105px;"></select>
                            </div>
                        </div>
                        <div class="popdivIndStyle">
                            Extra Duty:<input id="chkExDuty" style="margin-left: 11%;" type="checkbox" runat="server" data-chkstatus='U' />
                        </div>
                        <div class="popdivIndStyle">
                            Transfer To:<select id="CmpEmp" style="margin-left: 9%;" runat="server"></select>
                            <select id="cmbExtrDutyEmp" style="margin-left: 9%; width: 105px; display: none" runat="server">
                            </select>
                        </div>
                        <div class="PopupDivButon">
                            <input id="btnTransfer" type="button" runat="server" class="NewButton" value="Duty Transfer" title="Save Duty Transfer" />
                            <asp:HiddenField ID="hidEmpCode" runat="server" />
                            <asp:HiddenField ID="hidDpslno" runat="server" />
                            <input id="btnCancel" type="button" runat="server" class="NewButton DivRightCloseButton" value="Cancel Transfer" title="Close Duty Transfer" />
                        </div>
                    </div>
            </div>
    </div>
              <div id="divExchange" class="modaldialog-main" style="display:none">
            
        <div id="divExchangeContent">

            <div class="divTitle">
                Duty Exchange
            </div>
                    <div>
                        <div class="TitleDisplay">
                            <div class="popdivIndStyle">
                                Exchange   :
                                <asp:Label ID="lblexemp" runat="server" Style="margin-left: 46px;"></asp:Label>
                            </div>
                            <div class="popdivIndStyle">
                                Schedule Date:
                                <asp:Label ID="lblshexdate" runat="server" Style="margin-left: 21px;"></asp:Label>
                            </div>
                            <div class="popdivIndStyle">
                                Schedule Shift:
                                <asp:Label ID="lblexshift" runat="server" Style="margin-left: 22px;"></asp:Label>
                                <select id="CmbShiftEx" Visible="false" style="margin-left: 24px; width: 137px;"
                                    runat="server">
                                </select>
                            </div>
                        </div>
                        <div class="popdivIndStyle">
                            Exchange Date:
                            <asp:TextBox ID="txtExDate" runat="server" Style="margin-left: 20px; width: 28%;"
                                class="Mandatory input_single"></asp:TextBox>
                            
                        </div>
                        <div class="popdivIndStyle">
                            Exchanged Shift:<asp:UpdatePanel ID="upd1" runat="server">
                                <ContentTemplate>
                                    <asp:DropDownList ID="cmbExShift" AutoPostBack="true" runat="server"
                                        Style="margin-left: 105px; width: 31%;" class="input_single">
                                    </asp:DropDownList>
                                </ContentTemplate>
                            </asp:UpdatePanel>
                            
                        </div>
                        <div class="popdivIndStyle">
                            Exchange To:<select id="cmbExEmploye" class="input_single" style="margin-left: 33px; width: 31%;"
                                runat="server">
                            </select><label id="lblMessage" style="color: Red;">(Who have duty in
                                    this Shift !)</label>
                        </div>
                        <div class="popExDIvBtn">
                            <input id="btnSaveEx" type="button" runat="server" class="NewButton" value="Duty Exchange" title="Save Duty Exchange" />
                            <asp:HiddenField ID="hidExEmpCode" runat="server" />
                            <asp:HiddenField ID="hidExDpslno" runat="server" />
                            <input id="btnExCancel" type="button" runat="server" class="NewButton DivRightCloseButton" value="Cancel Exchange" title="Close Duty Exchange" />
                        </div>
                    </div>
            </div>
    </div>
              <div id="divMarkLeave" class="modaldialog-main" >
            
        <div id="divLeaveContent">

            <div class="divTitle">
                Mark Leave
            </div>
                    <div>
                        <div class="TitleDisplay">
                            <div class="popdivIndStyle">
                                Employee Name :
                                <asp:Label ID="lblLeaveEmp" runat="server" Style="margin-left: 31px;"></asp:Label>
                            </div>
                            <div class="popdivIndStyle">
                                Leave Date:
                                <asp:Label ID="lblLeaveDate" runat="server" Style="margin-left: 25px;"></asp:Label>
                            </div>
                            <div class="popdivIndStyle">
                                Shift:
                                <asp:Label ID="lblLeaveShift" runat="server" Style="margin-left: 61px;"></asp:Label>
                            </div>
                            <div class="popdivIndStyle">
                                Leave Type :
                                <select id="CmbleaveType" style="margin-left: 19px; width: 105px;" runat="server">
                                    <option value="FULL_DAY">Full Day</option>
                                    <option value="HALF_DAY">Half Day</option>
                                </select>
                            </div>
                            <div class="popdivIndStyle">
                                Remark :
                                <input id="txtLeaveRemark" type="text" style="margin-left: 9%; width: 61%;" runat="server" />
                            </div>
                        </div>
                        <div class="PopupDivButon">
                            <input id="btnSaveLeave" type="button" runat="server" class="NewButton" value="Save" title="Save Leave" />
                            <asp:HiddenField ID="hidDpSlnoLeave" runat="server" />
                            <asp:HiddenField ID="hidLeaveEmpCode" runat="server" />
                            <asp:HiddenField ID="hidleaveShiftCode" runat="server" />
                            <asp:HiddenField ID="hidLeaveDate" runat="server" />
                            <input id="btnLeaveclose" type="button" runat="server" class="NewButton" value="Close" title="Close" />
                        </div>
                    </div>
            </div>
                            <asp:Button ID="btSave" runat="server" CssClass="NewButton ComplRights"
                                Text=" Save[Alt+S]" TabIndex="6" Style="height: 30px; width: 100px;" UseSubmitBehavior="false" />
                    </div>
                </ContentTemplate>
            </asp:UpdatePanel>
        </asp:Panel>
    </div>
    <!--mdl_rigt_cntnt_div-->
    <iframe id="CallingPageDiv" style="width: 700px; height: 600px; border: 0px; display: none">
    </iframe>
    </form>
</body>
</html>
