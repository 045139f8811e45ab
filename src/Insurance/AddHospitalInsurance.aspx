<%@ Page Language="VB" AutoEventWireup="false" EnableEventValidation="false" CodeBehind="AddHospitalInsurance.aspx.vb" Inherits="AddHospitalInsurance" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Hospital Insurance</title>
    <link rel="shortcut icon" href="../Img/favicon.ico" />
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet" />
   
    <link href="../CSS/EMRStyle.css" rel="stylesheet" type="text/css" />
    <link href="../CSS/StyleForms.css" type="text/css" rel="stylesheet" />
    <link href="../CSS/EMRStyle.css" type="text/css" rel="stylesheet" />
    <link href="../CSS/LaundryStyle.css" rel="stylesheet" type="text/css" />
    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
    <link href="../CSS/NSStyle.css" rel="stylesheet" type="text/css" />
     <link href="../CSS/EMRPatientRecord.css" rel="stylesheet" type="text/css" />
    <script src="../node_modules/jquery/dist/jquery.min.js" type="text/javascript"></script>
    <script src="../node_modules/jquery-ui/dist/jquery-ui.min.js" type="text/javascript"></script>
    <script src="AddHospitalInsurance.js" type="text/javascript"></script>
    <script type="text/javascript">
        if ('<%= HttpUtility.JavaScriptStringEncode(Request("Module")) %>' == "EMR" && '<%= HttpUtility.JavaScriptStringEncode(Request("ptno")) %>' != '') {
                //    ptno = '<%= HttpUtility.JavaScriptStringEncode(Request("ptno")) %>'
        }
        
    </script>

</head>
<body>
    
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server"></asp:ScriptManager>
        <div>
            <asp:UpdateProgress ID="divLoadMessage" runat="server">
                <ProgressTemplate>
                    <div class="divLoadStatus">
                        Processing.. Please Wait...
                    </div>
                </ProgressTemplate>
            </asp:UpdateProgress>
            <asp:UpdatePanel ID="UpdatePanel1" runat="server">
                <ContentTemplate>
                    <div id="AppSearch" runat="server">
                        <div>
                            <table class="" style="width: 100%;">
                                <tr>
                                    <td class="GridHead" align="left">Insurance</td>
                                </tr>
                                <tr>
                                    <td class="txtleft txtStyleHead">
                                        Date
                                
                                    </td>
                                    <td>
                                        
                                        <input type="text" id="txtDate" runat="server" size="30" class="txtStyleInput" readonly="readonly" />
                                    </td>
                                    <td class="txtStyleHead">Name
                                    </td>
                                    <td>
                                        
                                        <input type="text" id="txtName" runat="server" maxlength="100" class="Mandatory  txtStyleInput" style="text-transform: capitalize;" />
                                    </td>
                                    <td class="txtStyleHead">Mobile
                                    </td>
                                    <td>
                                        
                                        <input type="text" id="txtMobile" runat="server" class="Mandatory  txtStyleInput" maxlength="10" onchange="CheckingMobNo(event)" onkeypress="CheckingMobNo2(event)" />
                                    </td>
                                    <td class="txtStyleHead">Insurance
                                    </td>
                                    <td align="left">
                                        
                                        <input type="text" id="txtInsurance" runat="server" class="Mandatory" maxlength="20" readonly="" style="width: 41.5%;" />
                                        <input type="button" class="NewButton" title="View Insurance Details" id="btnInsurance" runat="server" text="Select Insurance" value="Select Insurance" style="width: 47%; height: 100%;" />
                                    </td>
                                    <td class="txtStyleHead">Premium
                                    </td>
                                    <td>
                                        
                                        <input type="text" id="txtPremium" runat="server" class="Mandatory  " value="0.00" style="width: 47%; text-align: right;" onblur="ValidateNumber(this);" onkeypress="return isNumberKey(event);" size="30" maxlength="14" />
                                    </td>
                                    <td class="txtStyleHead">MAX Limit
                                    </td>
                                    <td>
                                        
                                        <input type="text" id="txtMaxLimit" runat="server" class="Mandatory" style="width: 47%; text-align: right;" onblur="ValidateNumber(this);" onkeypress="return numOnly(event);" size="30" maxlength="14" />
                                    </td>
                                    <td class="txtStyleHead">Address
                                    </td>
                                    <td>
                                        
                                        <input type="text" runat="server" id="txtAdd1" class="Mandatory txtStyleInput" style="text-transform: capitalize;" maxlength="40" />
                                    </td>
                                    <td>
                                        
                                        <input type="text" runat="server" id="txtAdd2" style="text-transform: capitalize;" class=" txtStyleInput" maxlength="40" />
                                    </td>
                                    <td>
                                        
                                        <input type="text" runat="server" id="txtAdd3" style="text-transform: capitalize;" class=" txtStyleInput" maxlength="40" />
                                    </td>
                                    <td>
                                        
                                        <input type="text" runat="server" id="txtAdd4" style="text-transform: capitalize;" class=" txtStyleInput" maxlength="40" />
                                    </td>
                                    <td class="txtStyleHead">Active
                                    </td>
                                    <td align="left">
                                        <select id="cmdStatus" runat="server" class=" txtStyleInput">
                                            <option value="N">Active</option>
                                            <option value="Y">Inactive</option>
                                        </select>
                                    </td>
                                    <td class="txtStyleHead">Remarks
                                    </td>
                                    <td>
                                        
                                        <input type="text" runat="server" id="txtRemarks" name="txtUser" placeholder="Remarks" maxlength="100" class=" txtStyleInput" />
                                    </td>
                                </tr>
                            </table>
                        </div>

                        <div id="PageSearch" runat="server" class="bedshift_popup_lft LGBorder " style="display: none; width: 100%; color: Black; padding: 3px; background-color: rgb(240, 240, 240); box-sizing: border-box;">
                            <table style="width: 100%;">
                                <tr>
                                    <td style="padding-right: 0%">
                                        From Date
                                    </td>
                                    <td style="width: 13%; padding-left: 0%; padding-right: 0%;">
                                        <input type="text" runat="server" id="txtFromDate" class="Mandatory  txtStyleInput" placeholder="From Date" title="From Date" maxlength="10" tabindex="1" />
                                    </td>
                                    <td style="padding-left: 0%;">
                                        To Date
                                    </td>
                                    <td style="width: 13%; padding-left: 0%; padding-right: 0%;">
                                        <input type="text" runat="server" id="txtToDate" class="Mandatory  txtStyleInput" placeholder="To Date" title="To Date" maxlength="10" tabindex="2" />
                                    </td>
                                    <td style="padding-left: 0%;">
                                        Policy
                                    </td>
                                    <td style="padding-left: 0%; width: 14%">
                                        <input type="text" runat="server" id="txtPolicy" class=" txtStyleInput" placeholder="Policy No" title="Policy No" tabindex="3" />
                                    </td>
                                    <td style="padding-left: 0%;">
                                        Beneficiary
                                    </td>
                                    <td style="width: 21%">
                                        <input type="text" runat="server" id="txtBenificier" class=" txtStyleInput" placeholder="Beneficiary" title="Beneficiary" tabindex="4" />
                                    </td>
                                    
                                    <td style="padding-right: 0%;">
                                        <input type="image" runat="server" id="ImgPendingSearch" src="../img/search.png" style="top: 2px;" class="NewButton" alt="search" />

                                    </td>
                                    
                                </tr>
                            </table>
                        </div>

                        <div id="div_RequisitionTable" style="overflow: hidden; border: 1px solid #DDD9D9; width: 100%; box-sizing: border-box; float: left; margin-top: 3px; height: 54%;">
                            <asp:Repeater ID="rprtHospInsurance" runat="server">
                                <HeaderTemplate>
                                    <table id="tblMembers" style="width: 100%;">
                                    <tr><th>#</th><th>Patient No</th><th>Name</th><th>Gender</th><th>Date of Birth</th><th>Age</th><th>Dependent</th><th>Relation</th><th>Active</th><th></th></tr>
                                </HeaderTemplate>
                                <ItemTemplate>
                                    <tr>
                                        <td class='' >
                                            <input type="hidden" id="hdnInsSlno" runat="server" value='<%#Container.DataItem("INS_SLNO")%>' />
                                            <input type="hidden" id="hdnSlNo" runat="server" value='<%#Container.DataItem("HDN_SLNO")%>' />
                                            <input type="hidden" id="hdnDependent" runat="server" value='<%#Container.DataItem("HDC_DEPENDENT")%>' />
                                            <input type="hidden" id="hdnRelation" runat="server" value='<%#Container.DataItem("RE_CODE")%>' />
                                            <input type="hidden" id="hdnCancel" runat="server" value='<%#Container.DataItem("HDC_CANCEL")%>' />
                                            <input type="hidden" id="hdnSave" runat="server" value='<%#Container.DataItem("SAVE")%>' />
                                            <input type="hidden" id="hdnDelete" runat="server" value='<%#Container.DataItem("DELETE")%>' />
                                            <input type="hidden" id="hdnGender" runat="server" value='<%#Container.DataItem("Gender")%>' />               
                                            <asp:Label ID="lblRowNum" runat="server" Text='<%# Container.ItemIndex + 1%>' />
                                        </td>
                                        <td class=''  title='<%#HttpUtility.HtmlEncode(Container.DataItem("PT_NO"))%>'>
                                            <asp:Label ID="lblPtNo" runat="server" Text='<%#HttpUtility.HtmlEncode(Container.DataItem("PT_NO"))%>' />
                                        </td>
                                        <td class=''  title='<%#HttpUtility.HtmlEncode(Container.DataItem("HDC_MEMBERNAME"))%>'>
                                            <asp:Label ID="lblName" runat="server" Text='<%#HttpUtility.HtmlEncode(Container.DataItem("HDC_MEMBERNAME"))%>' />
                                        </td>
                                        <td class='' >
                                            <select id="cmdGender" runat="server" class="jumpFocusToNext" disabled="disabled">
                                                <option value="0">--Select--</option>
                                                <option value="M">Male</option>
                                                <option value="F">Female</option>
                                                <option value="T">Transgender</option>
                                                <option value="O">Other</option>
                                            </select>
                                        </td>
                                        <td class='' >
                                            <asp:Label ID="lblDOB" runat="server" Text='<%#Container.DataItem("DOB")%>' />
                                        </td>
                                        <td class=''  title='<%#HttpUtility.HtmlEncode(Container.DataItem("Age"))%>'>
                                            <asp:Label ID="lblAge" runat="server" Text='<%#Container.DataItem("Age")%>' />
                                        </td>
                                        <td class=''  title='<%#HttpUtility.HtmlEncode(Container.DataItem("DEPENDENT"))%>'>
                                            <asp:Label ID="lblDependent" runat="server" />
                                        </td>
                                        <td class=''  title='<%#HttpUtility.HtmlEncode(Container.DataItem("RELATION"))%>'>
                                            <asp:Label ID="lblRelation" runat="server" Text='<%#HttpUtility.HtmlEncode(Container.DataItem("RELATION"))%>' />
                                        </td>
                                        <td class='' >
                                            <asp:Label ID="lblActive" runat="server" />
                                        </td>
                                        <td class='' >
                                            <asp:ImageButton ID="imgEdit" runat="server" ImageUrl="../Img/Edit.png" CommandName="EditItem" style="left:40%;" CssClass="NewButton btnHide " CommandArgument='<%#Container.DataItem("SlNo")%>' ToolTip="Edit Item"></asp:ImageButton>
                                            <asp:ImageButton ID="imgDelete" runat="server" Style="cursor: pointer;left:40%" CssClass="NewButton btnHide " ImageUrl="../Img/Clear.png" CommandArgument='<%#Container.DataItem("SlNo")%>' ToolTip="Delete Row" CommandName="DeleteRow"></asp:ImageButton>
                                        </td>
                                    </tr>
                                </ItemTemplate>
                                <FooterTemplate>
                                    <tr class="btnHide">
                                        <td >
                                            <input type="hidden" id="hdnFootInsSlno" runat="server"/>
                                            <input type="hidden" id="hdnFootSlNo" runat="server"/>
                                            <input type="hidden" id="hdnFootDependent" runat="server"/>
                                            <input type="hidden" id="hdnFootRelation" runat="server"/>
                                            <input type="hidden" id="hdnFootCancel" runat="server"/>
                                            <input type="hidden" id="hdnFootSave" runat="server"/>
                                            <input type="hidden" id="hdnFootDelete" runat="server"/>
                                            <input type="hidden" id="hdnFootGender" runat="server"/>
                                            <input type="hidden" id="hdnFootRowNum" runat="server"/>
                                        </td>
                                        <td >
                                            <input type="text" id="txtBPtNo" runat="server" class="clsDictList jumpFocusToNext" maxlength="10" size="10" style="width: 90%;" autocomplete="off" />
                                            <input type="hidden" id="hdnptno" runat="server" />
                                        </td>
                                        <td >
                                            <input type="text" id="txtBName" runat="server" class="Mandatory clsDictList jumpFocusToNext" maxlength="100" size="68" style="width: 90%;" autocomplete="off" />
                                        </td>
                                        <td >
                                            <select id="cmdGender" runat="server" class="jumpFocusToNext Mandatory" style="width: 98%;">
                                                <option value="0">--Select--</option>
                                                <option value="M">Male</option>
                                                <option value="F">Female</option>
                                                <option value="T">Transgender</option>
                                                <option value="O">Other</option>
                                            </select>
                                        </td>
                                        <td >
                                            <input type="text" id="txtDOB" runat="server" class="Mandatory jumpFocusToNext" maxlength="10" size="10" style="width: 90%;" placeholder="dd/MM/yyyy" autocomplete="off" />
                                        </td>
                                        <td >
                                            <input type="text" id="txtAge" runat="server" class="clsDictList jumpFocusToNext" maxlength="3" size="4" value="0" style="width: 90%;" autocomplete="off" />
                                        </td>
                                        <td >
                                            <input type="checkbox" id="chkDependent" runat="server" class="clsDictList jumpFocusToNext" style="left: 20%;" autocomplete="off" />
                                        </td>
                                        <td>
                                            <input type="text" id="txtRelation" runat="server" class="clsDictList jumpFocusToNext Mandatory" style="width: 90%;" disabled="disabled" autocomplete="off" />
                                        </td>
                                        <td>
                                            <select id="cmdActive" runat="server" class="jumpFocusToNext" style="width: 90%;">
                                                <option value="N">Active</option>
                                                <option value="Y">Inactive</option>
                                            </select>
                                        </td>
                                        <td class='' >
                                            <asp:ImageButton ID="imgFootEdit" runat="server" ImageUrl="../Img/OK.png" CommandName="AddRow" style="left:40%;" CssClass="NewButton " ToolTip="Add Item"></asp:ImageButton>
                                            <asp:ImageButton ID="imgFootDelete" runat="server" ImageUrl="../Img/Clear.png" CommandName="ClearTxt" style="left:40%;" CssClass="NewButton " ToolTip="Clear"></asp:ImageButton>
                                        </td>
                                    </tr>
                                    </table>
                                </FooterTemplate>
                            </asp:Repeater>

                            <asp:Repeater ID="rprtHospInsuranceHistory" runat="server">
                                <HeaderTemplate>
                                    <table id="tblHistory" style="width: 100%;">
                                    <tr><th>#</th><th>Date</th><th>Hospital</th><th>Policy No</th><th>Beneficiary</th><th>Address</th><th>Status</th><th>Premium</th><th>Max Limit</th><th>Used Amount</th><th></th></tr>
                                </HeaderTemplate>
                                <ItemTemplate>
                                    <tr>
                                        <td>
                                            <%# Container.ItemIndex + 1%>
                                        </td>
                                        <td>
                                            <%# New GenFunction().GetDateString(Container.DataItem("HID_DATE"), "dd/MM/yyyy")%>
                                        </td>
                                        <td title='<%# HttpUtility.HtmlEncode(StrConv(Container.DataItem("MHC_DESC"), VbStrConv.ProperCase))%>'>
                                            <%# HttpUtility.HtmlEncode(StrConv(Container.DataItem("MHC_DESC"), VbStrConv.ProperCase))%>
                                        </td>
                                        <td>
                                            <%#HttpUtility.HtmlEncode(Container.DataItem("HIC_POLICYNO"))%>
                                        </td>
                                        <td title='<%# HttpUtility.HtmlEncode(StrConv(Container.DataItem("HIC_BENEFICIARY"), VbStrConv.ProperCase))%>'>
                                            <%# HttpUtility.HtmlEncode(StrConv(Container.DataItem("HIC_BENEFICIARY"), VbStrConv.ProperCase))%>
                                        </td>
                                        <td title='<%# HttpUtility.HtmlEncode(StrConv(Container.DataItem("ADDRESS"), VbStrConv.ProperCase))%>'>
                                            <%# HttpUtility.HtmlEncode(StrConv(Container.DataItem("ADDRESS"), VbStrConv.ProperCase))%>
                                        </td>
                                        <td>
                                            <%#HttpUtility.HtmlEncode(Container.DataItem("STATUS"))%>
                                        </td>
                                        <td style="text-align: right;">
                                            
                                            <%# FormatNumber(CDbl(If(IsDBNull(Container.DataItem("HIN_PREMIUM")), 0, Container.DataItem("HIN_PREMIUM"))), 3, , , TriState.False)%>
                                        </td>
                                        <td style="text-align: right;">
                                            
                                            <%# FormatNumber(CDbl(If(IsDBNull(Container.DataItem("HIN_MAXLIMIT")), 0, Container.DataItem("HIN_MAXLIMIT"))), 3, , , TriState.False)%>
                                        </td>
                                        <td style="text-align: right;">
                                            
                                            <%# FormatNumber(CDbl(If(IsDBNull(Container.DataItem("HIN_USEDAMT")), 0, Container.DataItem("HIN_USEDAMT"))), 3, , , TriState.False)%>
                                        </td>
                                        <td style="text-align: right;">
                                            <asp:ImageButton ID="ListingimgEdit" runat="server" ImageUrl="../Img/Edit.png" Style="padding: 2px" CommandName="EditRow" CssClass="NewButton" CommandArgument='<%#Container.DataItem("HIC_SLNO")%>' ToolTip="Edit Insurance"></asp:ImageButton>
                                        </td>
                                    </tr>
                                </ItemTemplate>
                                <FooterTemplate>
                                    </table>
                                </FooterTemplate>
                            </asp:Repeater>
                            
                        </div>
                    </div>
                    <div class="Clear"></div>
                    <div class="ToolDiv" id="LGBorder">
                        <input type="button" id="btnBack" runat="server" class="NewButton" value="Search[Alt+R]" accesskey="R" style="height: 30px; width: 100px;" onclick='ChagePageView();' title='Search[Alt+R]' />
                        <input type="button" id="btnAdd" runat="server" class="NewButton" value="Add" style="height: 30px; width: 100px; display: none;" onclick='changeToPageLoadView();' />
                        <input id="btnSave" runat="server" class="NewButton" type="button" accesskey="s" style="height: 30px; width: 100px; display:none;" value="Save" title="Save [Alt + S]" />
                            <input id="btnSave1" runat="server" class="NewButton" type="button" accesskey="s" style="height: 30px; width: 100px;" value="Save[Alt+S]" title="Save [Alt + S]" onclick='Checkvalidation();' />
                        <input type="button" id="btnClear" runat="server" class="NewButton" value="Clear[Alt+C]" accesskey="c" style="height: 30px; width: 100px;" title="Cancel [Alt + C]" />
                        <input type="hidden" id="hdnRandomNo" runat="server" />
                        <input type="hidden" id="hdnActiveUniqueNo" runat="server" />
                        <input type="hidden" id="hdnInsSlno" runat="server" />
                        <input type="hidden" id="hdnSlNo" runat="server" />
                        <input type="hidden" id="hdnEditMode" runat="server" />
                        <input type="hidden" id="hdnHocDecimal" runat="server" />
                        <input type="hidden" id="hdnUsedAmt" runat="server" />
                        <input type="hidden" id="hdnRowNum" runat="server" />
                    </div>
                    <triggers>              
            </triggers>
                </ContentTemplate>
            </asp:UpdatePanel>
            <iframe id="Addpolicyop" style="width: 98% !important; height: 500px; border: 0px; display: none; min-width: 98%;"></iframe>
            <div id="divInsuranceOpen" runat="server" style="display: none">
                <asp:UpdatePanel ID="upd1" runat="server">
                    <ContentTemplate>
                        <input type="button" id="btnNewInsurance" runat="server" value="New Insurance" class="NewButton" title="New Insurance" />
                        <div style="max-height: 125px; min-height: 125px; overflow-y: auto;">
                            <asp:Repeater runat="server" ID="rptinsurancelist">
                                <HeaderTemplate>
                                    <table id="tblInsuranceList" style="width: 100%;">
                                    <tr><th>#</th><th style="display: none;"></th><th>Insurance</th><th>Policy</th><th>Policy No</th><th>Valid To</th><th>Status</th><th class="notdocview"></th><th>Select</th></tr>
                                </HeaderTemplate>
                                <ItemTemplate>
                                    <tr>
                                        <td class="">
                                            <%# Container.ItemIndex + 1%>
                                        </td>
                                        <td style="display: none;">
                                            <label id="lbltpa">
                                                <%#HttpUtility.HtmlEncode(Container.DataItem("TPA_NAME"))%></label>
                                            <input type="hidden" id="hdninsslno1" runat="server" value='<%#Container.DataItem("INS_SLNO")%>' />
                                            <input type="hidden" id="rpthdnsccode" runat="server" value='<%#Container.DataItem("SC_CODE")%>' />
                                            <input type="hidden" id="rpthdnincode" runat="server" value='<%#Container.DataItem("IN_CODE")%>' />
                                            <input type="hidden" id="rpthdnpocode" runat="server" value='<%#Container.DataItem("PO_CODE")%>' />
                                            <input type="hidden" id="rpthdnscdesc" runat="server" value='<%#Container.DataItem("scc_desc")%>' />
                                            <input type="hidden" id="rpthdnscInsDesc" runat="server" value='<%#Container.DataItem("INC_DESC")%>' />
                                            <input type="hidden" id="hfCusCode" runat="server" value='<%#Container.DataItem("cu_code")%>' />
                                            <input type="hidden" id="hfCustomer" runat="server" value='<%#Container.DataItem("cuc_name")%>' />
                                        </td>
                                        <td class="">
                                            <label id="lblinsurance">
                                                <%#HttpUtility.HtmlEncode(Container.DataItem("INC_DESC"))%></label>
                                        </td>
                                        <td class="">
                                            <label id="lblpolicy">
                                                <%#HttpUtility.HtmlEncode(Container.DataItem("POC_NAME"))%></label>
                                        </td>
                                        <td class="">
                                            <label id="lblpolicyno">
                                                <%#HttpUtility.HtmlEncode(Container.DataItem("INS_POLICYNO"))%></label>
                                        </td>
                                        <td class="">
                                            <label id="lblexpdate">
                                                <%#HttpUtility.HtmlEncode(Container.DataItem("IND_PTO"))%></label>
                                        </td>
                                        <td class="">
                                            <label id="lblstatus">
                                                <%#HttpUtility.HtmlEncode(Container.DataItem("stat"))%></label>
                                        </td>
                                        <td class="notdocview">
                                            <img alt="View Hospital Insurance" src="../img/Eye16.png" id="imgViewIns" class="NewButton imgDocView nd"
                                                title="View Hospital Insurance" />
                                        </td>
                                        <td class="TAL">
                                            <input class="chk nd" type="checkbox" id="chkSelect" runat="server" />
                                        </td>
                                    </tr>
                                </ItemTemplate>
                                <FooterTemplate>
                                    </table>
                                </FooterTemplate>
                            </asp:Repeater>
                        </div>
                        <input type="hidden" id="hdnModeFrom" runat="server" />
                        <input id="btnInsuranceSelector" type="button" runat="server" value="button" style="display: none;" />
                        <input id="btbindinsurancegrid" type="button" runat="server" value="button" style="display: none;" />
                        <input id="btnInsSelect" type="button" runat="server" value="button" style="display: none;" />
                    </ContentTemplate>
                    <Triggers>
                        <asp:AsyncPostBackTrigger ControlID="btnInsuranceSelector" EventName="ServerClick" />
                        <asp:AsyncPostBackTrigger ControlID="btbindinsurancegrid" EventName="ServerClick" />
                        <asp:AsyncPostBackTrigger ControlID="btnInsSelect" EventName="ServerClick" />
                    </Triggers>
                </asp:UpdatePanel>
            </div>
        </div>
    </form>
</body>
</html>
