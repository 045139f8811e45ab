<%@ Page Language="VB" AutoEventWireup="false" EnableEventValidation="false" CodeBehind="AddInsuranceRegistration.aspx.vb" Inherits="AddInsuranceRegistration" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Insurance Registration</title>
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet" />
    <script src="../node_modules/jquery/dist/jquery.min.js" type="text/javascript"></script>
    <script src="../node_modules/jquery-ui/dist/jquery-ui.min.js" type="text/javascript"></script>
    <script src="AddHospitalInsurance.js" type="text/javascript"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server"></asp:ScriptManager>
        <table style="width: 100%;">
            <tr>
                <td class="GridHead" align="left">Insurance Registration</td>
            </tr>
            <tr>
                <td class="txtStyleHead">Insurance</td>
                <td>
                    <select id="cmdInsurance" runat="server" class="Mandatory txtStyleInput"></select>
                </td>
                <td class="txtStyleHead">Policy</td>
                <td>
                    <select id="cmdPolicy" runat="server" class="Mandatory txtStyleInput"></select>
                </td>
                <td class="txtStyleHead">Policy No</td>
                <td>
                    <input type="text" id="txtPolicyNo" runat="server" class="Mandatory txtStyleInput" maxlength="20" />
                </td>
                <td class="txtStyleHead">Valid From</td>
                <td>
                    <input type="text" id="txtValidFrom" runat="server" class="Mandatory txtStyleInput" maxlength="10" placeholder="dd/MM/yyyy" />
                </td>
                <td class="txtStyleHead">Valid To</td>
                <td>
                    <input type="text" id="txtValidTo" runat="server" class="Mandatory txtStyleInput" maxlength="10" placeholder="dd/MM/yyyy" />
                </td>
            </tr>
        </table>
        <div class="ToolDiv">
            <input type="button" id="btnSave" runat="server" class="NewButton" value="Save" style="height: 30px; width: 100px;" />
            <input type="button" id="btnClose" class="NewButton" value="Close" style="height: 30px; width: 100px;" onclick="parent.$('#Addpolicyop').hide();" />
        </div>
    </form>
    <script type="text/javascript">
        $('#txtValidFrom, #txtValidTo').datepicker({ dateFormat: 'dd/mm/yy', changeMonth: true, changeYear: true });
    </script>
</body>
</html>
