Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain

''' <summary>Registers an insurance of the signed-in hospital under the unique number that the Hospital Insurance page
''' hands it (UniqueNo), in that page's #Addpolicyop frame, and hands the number back to it.</summary>
Public Class AddInsuranceRegistration
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared by Page_Load and the save handler for the session check, the date parsing and the
    ''' client scripts.
    ''' </summary>
    Dim _genFun As New GenFunction

    ''' <summary>
    ''' CheckSession ends the request with a redirect when no user is signed in. The selects are
    ''' bound on the first load only, so on postbacks they keep the user's choice.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _genFun.CheckSession()
        If Not Page.IsPostBack Then
            Dim _bll As New PharmacyBLL
            BindSelect(cmdInsurance, _bll.GetInsuranceCompanyList(), "INC_DESC", "IN_CODE")
            BindSelect(cmdPolicy, _bll.GetPolicyList(), "POC_NAME", "PO_CODE")
        End If
    End Sub

    ''' <summary>
    ''' DataBind replaces the items with the table's rows. "--Select--" is then inserted first with
    ''' an empty value, which the save handler reads as nothing chosen.
    ''' </summary>
    Private Sub BindSelect(ByVal cmd As HtmlControls.HtmlSelect, ByVal dt As DataTable, ByVal textField As String, ByVal valueField As String)
        cmd.DataSource = dt
        cmd.DataTextField = textField
        cmd.DataValueField = valueField
        cmd.DataBind()
        cmd.Items.Insert(0, New WebControls.ListItem("--Select--", ""))
    End Sub

    ''' <summary>
    ''' The checks run in order, and only the first failing one shows its warning. Both dates must
    ''' match dd/MM/yyyy exactly: "31/02/2024" fails to parse, and a to date before the from date is
    ''' refused, while equal dates pass.
    ''' </summary>
    Protected Sub btnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.ServerClick
        Dim validFrom, validTo As DateTime
        Dim uniqueNo As String = Request.QueryString("UniqueNo")
        If cmdInsurance.Value = "" Then
            _genFun.RunScript(Me, "ShowError('Warning','Select any insurance');", False)
        ElseIf cmdPolicy.Value = "" Then
            _genFun.RunScript(Me, "ShowError('Warning','Select any policy');", False)
        ElseIf txtPolicyNo.Value.Trim = "" Then
            _genFun.RunScript(Me, "ShowError('Warning','Enter policy no.');", False)
        ElseIf Not _genFun.ConvertToDate(txtValidFrom.Value.Trim, validFrom, "dd/MM/yyyy") Then
            _genFun.RunScript(Me, "ShowError('Warning','Error in valid from date');", False)
        ElseIf Not _genFun.ConvertToDate(txtValidTo.Value.Trim, validTo, "dd/MM/yyyy") OrElse validTo < validFrom Then
            _genFun.RunScript(Me, "ShowError('Warning','Error in valid to date');", False)
        ElseIf String.IsNullOrEmpty(uniqueNo) Then
            _genFun.RunScript(Me, "ShowError('Warning','No unique number');", False)
        ElseIf IsNothing(New PharmacyBLL().InsertInsuranceRegistration(uniqueNo, Session("HoCode"), cmdInsurance.Value, cmdPolicy.Value,
                                                                      txtPolicyNo.Value.Trim.ToUpper, validFrom, validTo)) Then
            ' Reached when the insert failed and PharmacyBLL returned Nothing.
            _genFun.RunScript(Me, "ShowError('Error','Something went wrong.');", False)
        Else
            ' Calls the parent page's InsuranceRegistered with the unique number, encoded so that
            ' a quote in it cannot end the script string.
            _genFun.RunScript(Me, "parent.InsuranceRegistered('" & HttpUtility.JavaScriptStringEncode(uniqueNo) & "');", False)
        End If
    End Sub

End Class
