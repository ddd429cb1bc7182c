<%@ Page Title="" Language="VB" MasterPageFile="~/Radiology/RadiologyMaster.master"
    AutoEventWireup="false" Inherits="Radiology_RadiologyWaitingList" %>

<asp:Content ID="Content1" ContentPlaceHolderID="head" runat="Server">
    <script src="RadiologyWaitingList.js"></script>

</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder1" runat="Server">
    <asp:UpdateProgress ID="UpdateProgress1" runat="server" AssociatedUpdatePanelID="UpdHome">
        <ProgressTemplate>
            <div class="divNormalMessage">
                Processing.. Please Wait...</div>
        </ProgressTemplate>
    </asp:UpdateProgress>
    <asp:UpdatePanel ID="UpdHome" runat="server">
        <ContentTemplate>
            <div class="SearchBar " style="height:100%; position:absolute; width:100%;">
                        <div>
                        <asp:DropDownList ID="cmbMachine" TabIndex="1" Style="width: 30%;" runat="server"
                            AutoPostBack="True">
                        </asp:DropDownList>
                            Radiologist
                            <asp:DropDownList ID="cmbRadiologist" TabIndex="2" Style="width: 30%;" runat="server"
                                AutoPostBack="True">
                            </asp:DropDownList>
                        </div>
                        <div>
                        <asp:DropDownList ID="CmbCateory" TabIndex="3" Style="width: 34%;" runat="server"
                            AutoPostBack="True">
                        </asp:DropDownList>
                            Bill Counter
                            <asp:DropDownList ID="CmbCounter" TabIndex="4" Style="width: 34%;" runat="server"
                                AutoPostBack="True">
                            </asp:DropDownList>
                        </div>
                        <input type="hidden" id="hdnPatVisibility" runat="server" />
                        <input type="hidden" id="hdnRights" runat="server" />
                        <input type="hidden" id="hdnPacsLink" runat="server" />
                        <input type="hidden" id="hdnPacsUsname" runat="server" />
                        <input type="hidden" id="hdnPacspwd" runat="server" />
                        <input type="hidden" id="hdnPacsLinkFormat" runat="server" />
                        <input type="hidden" id="hidMode" runat="server" />
                        <div style="margin-top: -2px; border: 1px solid Gray; border-radius: 3px; width: 14%;
                            text-align: center; padding-right: 7px; margin-top: 2px; background-color: white;">
                            <input type="button" class="NewButton" id="btnShowDates" style="font-size: 12px;
                                width: 50%; color: #2779aa; vertical-align: bottom;" runat="server" />
                            <img class="NewButton" id="btnNextDate" title="Next" src="../img/Right.png" style="vertical-align: bottom;">
                            <input id="txtSelectedDates" type="hidden" runat="server" />
                            <input type="hidden" id="hidCurDays" runat="server" />
                        </div>
                        <asp:Image ID="btnSearch" TabIndex="5" CssClass="NewButton" ImageUrl="~/img/search.png"
                            Style="top: 4px;" runat="server" />
                        <div id="AppointmentButton" title="Appointment" class="OptButton ActiveButton" runat="server">
                                Appointment</div>
                            <div id="BilledButton" title="Billed" class="OptButton" runat="server">
                                Billed</div>
                    <div class="DivResultSet" style="overflow-x: hidden; width: 100%; height: 93%; position: absolute;
                        padding-top: 5px; padding-left: 1px; overflow-y: auto">
                        <asp:Repeater ID="rptArrived" runat="server">
                            <HeaderTemplate>
                                <table id="Table1" style="width: 100%;" border="0" cellspacing="0" cellpadding="2"
                                    class="GridStyle">
                                    <thead>
                                        <tr class="HeaderStyle">
                                            <th style="width: 25px !important;">
                                                Sl#
                                            </th>
                                            <th style="">Patient No</th>
                                            <th style="">Patient Name</th>
                                            <th style="">Mobile</th>
                                            <th style="">Procedure</th>
                                            <th style="">Machine</th>
                                            <th style="">Radiologist</th>
                                            <th style="" id="TdNurseHead" runat="server">
                                                Nurse Name
                                            </th>
                                            <th style="" id="TdRemarksHead" runat="server">
                                                Remarks
                                            </th>
                                            <th style="" id="TimeHead" runat="server">
                                                Appointment Time
                                            </th>
                                            <th style="">Waiting</th>
                                            <th style="">Bed / Ward</th>
                                            <th style="">Scan</th>
                                            <th style="">Result</th>
                                            <th style="" id="tokenHead" runat="server">
                                                Token#
                                            </th>
                                            <th style="width: 40px !important;">
                                            </th>
                                            <th style="width: 40px !important;" id="tdheadBtn" class="Tdcallpatient" runat="server">
                                            </th>
                                            <th style="width: 40px !important;">
                                            </th>
                                            <th style="width: 40px !important;"></th>
                                        </tr>
                                    </thead>
                                    <tbody>
                            </HeaderTemplate>
                            <ItemTemplate>
                                <tr id="trRow" runat="server">
                                    <td style="text-align: center">
                                        <%# Container.ItemIndex + 1 %>
                                        <input type="hidden" id="hidSLno" runat="server" value='<%# Container.ItemIndex + 1 %>' />
                                        <input type="hidden" id="hidAbkslno" runat="server" value='<%# Container.DataItem("BMC_SLNO") %>' />
                                        <input type="hidden" id="hidAbmccnt" runat="server" value='<%# Container.DataItem("BMC_CNT") %>' />
                                        <input type="hidden" id="hidDocname" runat="server" value='<%# Container.DataItem("DOC_NAME") %>' />
                                        <input type="hidden" id="hidNurname" runat="server" value='<%# Container.DataItem("NUR_NAME") %>' />
                                        <input type="hidden" id="hidRaddocode" runat="server" value='<%# Container.DataItem("Raddocode") %>' />
                                        <input type="hidden" id="hidRadnurcode" runat="server" value='<%# Container.DataItem("Radnurcode") %>' />
                                    </td>
                                    <td style="" runat="server" title='<%# Container.DataItem("PT_NO") %>'>
                                        <%# Container.DataItem("PT_NO") %>
                                        <input type="hidden" id="hidPtno" runat="server" value='<%# Container.DataItem("PT_NO") %>' />
                                        <input type="hidden" id="HidEqCode" runat="server" value='<%# Container.DataItem("EQ_CODE") %>' />
                                        <input type="hidden" id="hidPtName" runat="server" value='<%# Container.DataItem("PTC_NAME") %>' />
                                        <input type="hidden" id="hidpdcode" runat="server" value='<%# Container.DataItem("PD_CODE") %>' />
                                        <input type="hidden" id="hidtoken" runat="server" value='<%# Container.DataItem("RDN_TOKEN") %>' />
                                    </td>
                                    <td style="" runat="server" title='<%# Container.DataItem("PTC_NAME") %>'>
                                        <%# IIf(IsDBNull(Container.DataItem("PTC_PATIENTIMAGENAME")), "<img src='../img/nophoto.png'  style='width:20px;vertical-align: bottom;' />", "<img src='" & Container.DataItem("PtImgPAth") & "/PatientPhoto/" & Container.DataItem("PTC_PATIENTIMAGENAME") & "' style='width:20px;vertical-align: bottom;'/>") %>
                                        <%# TrimData(Container.DataItem("PTC_NAME")) %>
                                    </td>
                                    <td style="">
                                        <%# Container.DataItem("PTC_MOBILE") %>
                                    </td>
                                    <td style="word-break: break-all; width: 10%" runat="server" title='<%# Container.DataItem("PDC_DESC") %>'>
                                        <%# TrimData(Container.DataItem("PDC_DESC")) %>
                                    </td>
                                    <td style="" runat="server" title='<%# Container.DataItem("EQ_NAME") %>'>
                                        <%# TrimData(Container.DataItem("EQ_NAME")) %>
                                    </td>
                                    <td style="" runat="server" title='<%# Container.DataItem("DOC_NAME") %>'>
                                        <%# TrimData(Container.DataItem("DOC_NAME")) %>
                                    </td>
                                    <td style="" id="TdNurseHead" runat="server" title='<%# Container.DataItem("NUR_NAME") %>'>
                                        <%# TrimData(Container.DataItem("NUR_NAME")) %>
                                    </td>
                                    <td style="" id="TdRemarksHead" runat="server" title='<%# Container.DataItem("REMARKS") %>'>
                                        <%# If(IsDBNull(Container.DataItem("REMARKS")) Or Container.DataItem("REMARKS").ToString.Trim.Length = 0, " ", TrimData(Container.DataItem("REMARKS"))) %>
                                    </td>
                                    <td style="">

                                        <%# (New GenFunction).GetDateString(Container.DataItem("BOOK_FRMTIME"), "HH:mm") %>
                                        <input type="hidden" id="hidApptime" runat="server" value='<%# If(IsDBNull(Container.DataItem("App_Time")) Or Container.DataItem("App_Time").ToString.Trim.Length = 0, "", (New GenFunction).GetDateString(Container.DataItem("App_Time"), "hh:mm tt")) %>' />
                                    </td>
                                    <td style="">
                                        <%# Container.DataItem("DURATION") %>
                                    </td>
                                    <td style="width: 8%">
                                        <%# If(Container.DataItem("BMC_IPOP") = "O", "", Container.DataItem("BDC_NO") & "/ " & Container.DataItem("NSC_DESC")) %>
                                    </td>
                                    <td style="">
                                        <input type="checkbox" id="chkScan" onclick="CheckScan(this);" runat="server" checked='<%# Container.DataItem("BDC_PROCESSED") = "Y" %>' />
                                    </td>
                                    <td style="">
                                        <input type="checkbox" id="chkResult" onclick="CheckResultReady(this);" runat="server" checked='<%# Container.DataItem("BDC_RESULTCOMPLETED") = "Y" %>' />
                                    </td>
                                    <td style="">
                                        <%# Container.DataItem("RDN_TOKEN") %>
                                    </td>
                                    <td style="width: 40px !important;">
                                        <img src='../img/TreatmentSum.png' id="btnTrSummary" alt="Treatment Summary" class='NewButton PToolClick'
                                            title='Treatment Summary' data-ptno='<%# Container.DataItem("PT_NO") %>' style="margin-top: 2px;
                                            margin-left: 10px; display: inline; padding: 1px; height: 14px;" />
                                    </td>
                                    <td style="width: 40px !important;" id="tdItemBtn" class="Tdcallpatient" runat="server">
                                        
                                        <div class="NewButton" id="btnCallPat" style="width: 30%; padding: 5px; margin: 2px;
                                            margin-left: 9px;" title="Call Patient" onclick="CallPatient(this);" runat="server">
                                            <i class="fa fa-volume-control-phone"></i>
                                        </div>
                                    </td>
                                    <td style="width: 40px !important;">
                                        <%# If(Container.DataItem("BMC_IPOP") = "O", "<div id='DivOP' class='OP Legend LGShadow' style='cursor: default;float:right;'>OP</div>", "<div id='DivIP' style='cursor: default;float:right;' class='IP Legend LGShadow'>IP</div>") %>
                                    </td>
                                    <td style="width: 40px !important;">                                        
                                        <%# IIf(Container.DataItem("Rbc_Priority") = "H", "<img src='../img/Priority03.png'  style='width:20px;vertical-align: bottom;'  title='High Priority' />", "") %>
                                    </td>
                                </tr>
                            </ItemTemplate>
                            <FooterTemplate>
                                </tbody> </table>
                            </FooterTemplate>
                        </asp:Repeater>
                        <asp:Repeater ID="RptCompleted" runat="server">
                            <HeaderTemplate>
                                <table id="Table2" style="width: 100%;" border="0" cellspacing="0" cellpadding="2"
                                    class="GridStyle">
                                    <thead>
                                        <tr class="HeaderStyle">
                                            <th style="width: 25px !important;">
                                                Sl#
                                            </th>
                                            <th style="">Patient No</th>
                                            <th style="">Patient Name</th>
                                            <th style="">Mobile</th>
                                            <th style="">Procedure</th>
                                            <th style="">Machine</th>
                                            <th style="">Radiologist</th>
                                            <th style="" id="TdNurseHead" runat="server">
                                                Nurse Name
                                            </th>
                                            <th style="" id="TdRemarksHead" runat="server">
                                                Remarks
                                            </th>
                                            <th style="" id="TimeHead" runat="server">
                                                Appointment Time
                                            </th>
                                            <th style="" id="Td1" runat="server">
                                                Completed Time
                                            </th>
                                            <th style="">Bed / Ward</th>
                                            <th style="" id="tokenHead" runat="server">
                                                Token#
                                            </th>
                                            <th style="">Status</th>
                                            <th style="width: 40px !important;">
                                            </th>
                                            <th style="width: 40px !important;">
                                            </th>
                                            <th style="width: 40px !important;"></th>
                                        </tr>
                                    </thead>
                                    <tbody>
                            </HeaderTemplate>
                            <ItemTemplate>
                                <tr id="trRow" bgcolor="#f4f4f4" runat="server">
                                    <td style="text-align: center">
                                        <%# Container.ItemIndex + 1 %>
                                        <input type="hidden" id="hidAbkslno" runat="server" value='<%# Container.DataItem("BK_SLNO") %>' />
                                        <input type="hidden" id="hidPtno" runat="server" value='<%# Container.DataItem("PT_NO") %>' />
                                    </td>
                                    <td style="" runat="server" title='<%# Container.DataItem("PT_NO") %>'>
                                        <%# Container.DataItem("PT_NO") %>
                                    </td>
                                    <td style="width: 10%">
                                        <%# IIf(IsDBNull(Container.DataItem("PTC_PATIENTIMAGENAME")), "<img src='../img/nophoto.png'  style='width:20px;vertical-align: bottom;' />", "<img src='" & Container.DataItem("PtImgPAth") & "/PatientPhoto/" & Container.DataItem("PTC_PATIENTIMAGENAME") & "' style='width:20px;vertical-align: bottom;'/>") %>
                                        <%# Container.DataItem("PTC_NAME") %>
                                    </td>
                                    <td style="">
                                        <%# Container.DataItem("PTC_MOBILE") %>
                                    </td>
                                    <td style="word-break: break-all; width: 10%" runat="server" title='<%# Container.DataItem("PDC_DESC") %>'>
                                        <%# TrimData(Container.DataItem("PDC_DESC")) %>
                                    </td>
                                    <td style="" runat="server" title='<%# Container.DataItem("EQ_NAME") %>'>
                                        <%# If(IsDBNull(Container.DataItem("EQ_NAME")) Or Container.DataItem("EQ_NAME").ToString.Trim.Length = 0, "", TrimData(Container.DataItem("EQ_NAME"))) %>
                                    </td>
                                    <td style="" runat="server" title='<%# Container.DataItem("DOC_NAME") %>'>
                                        <%# If(IsDBNull(Container.DataItem("DOC_NAME")) Or Container.DataItem("DOC_NAME").ToString.Trim.Length = 0, "", TrimData(Container.DataItem("DOC_NAME"))) %>
                                    </td>
                                    <td style="" id="TdNurseHead" runat="server" title='<%# Container.DataItem("NUR_NAME") %>'>
                                        <%# If(IsDBNull(Container.DataItem("NUR_NAME")) Or Container.DataItem("NUR_NAME").ToString.Trim.Length = 0, "", TrimData(Container.DataItem("NUR_NAME"))) %>
                                    </td>
                                    <td style="" id="TdRemarksHead" runat="server" title='<%# Container.DataItem("REMARKS") %>'>
                                        <%# If(IsDBNull(Container.DataItem("REMARKS")) Or Container.DataItem("REMARKS").ToString.Trim.Length = 0, " ", TrimData(Container.DataItem("REMARKS"))) %>
                                    </td>
                                    <td style="">
                                        <%# (New GenFunction).GetDateString(Container.DataItem("BOOK_FRMTIME"), "hh:mm tt") %>
                                        <input type="hidden" id="hidApptime" runat="server" value='<%# If(IsDBNull(Container.DataItem("App_Time")) Or Container.DataItem("App_Time").ToString.Trim.Length = 0, "", (New GenFunction).GetDateString(Container.DataItem("App_Time"), "hh:mm tt")) %>' />
                                    </td>
                                    <td style="">
                                        <%# (New GenFunction).GetDateString(Container.DataItem("BDD_RCOMPLETEDDATE"), "hh:mm tt") %>
                                    </td>
                                    <td style="text-align: center;">
                                        <%# If(Container.DataItem("BMC_IPOP") = "O", "", Container.DataItem("BDC_NO") & "/ " & Container.DataItem("NSC_DESC")) %>
                                    </td>
                                    <td style="">
                                        <%# Container.DataItem("RDN_TOKEN") %>
                                    </td>
                                    <td style="text-align: center;">
                                        <%# If(Container.DataItem("BDC_RESULTCOMPLETED") = "Y", "<div class='Legend Completed' title='Completed'>Completed</div>", "") %>
                                    </td>
                                    <td>
                                        <%# If(Container.DataItem("BMC_IPOP") = "O", "<div id='DivOP' class='OP Legend LGShadow' style='cursor: default;float:right;'>OP</div>", "<div id='DivIP' style='cursor: default;float:right;' class='IP Legend LGShadow'>IP</div>") %>
                                    </td>
                                    <td style="" id="tdPacs" runat="server">
                                    </td>
                                    <td>                                        
                                        <%# IIf(Container.DataItem("Rbc_Priority") = "H", "<img src='../img/Priority03.png'  style='width:20px;vertical-align: bottom;'  title='High Priority' />", "") %>
                                    </td>
                                </tr>
                            </ItemTemplate>
                            <FooterTemplate>
                                </tbody> </table>
                            </FooterTemplate>
                        </asp:Repeater>
                    </div>
                    <div id="DivNoData" class="LGShadow" 
                        style="width: 77%; position: absolute; margin-left: 25px; background-color: rgb(161, 168, 174);
                        margin-top: 18px;" runat="server" visible="false">
                        <span style="margin-left: 44%; font-size: medium; color: rgb(255, 255, 255);">No Result
                            Found</span>
                    </div>
            </div>
                    <input type="hidden" id="hidcallpatient" runat="server" />
            <input type="button" ID="btnrefreshs" runat="server" value="btndummy" style="display: none;" />
            <div id="divConfirmation" title="Confirm" style="display: none">
                <table id="tblEntry" runat="server" width="100%">
                <tr id="trhospital" runat="server">
                        <td width="20%">
                            Doctor Name
                        </td>
                        <td>
                            <asp:TextBox ID="txtEntDoctor" CssClass="Mandatory" Style="width: 85%;" MaxLength="40"
                                runat="server"></asp:TextBox>
                            <input type="hidden" id="hidEntDocode" runat="server" />
                        </td>
                    </tr>
                    <tr>
                        <td width="20%">
                            Nurse Name
                        </td>
                        <td>
                            <asp:TextBox ID="txtEntNurse" CssClass="Mandatory" Style="width: 85%;" MaxLength="40"
                                runat="server"></asp:TextBox>
                            <input type="hidden" id="hidEntNurcode" runat="server" />
                        </td>
                    </tr>
                    <tr>
                    <td colspan="2"></td>
                    </tr>
                </table>
                <p>
                    <b>Are you sure to mark this result as completed?</b>
                </p>
            </div>
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
