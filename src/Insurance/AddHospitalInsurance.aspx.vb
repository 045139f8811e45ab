Imports System.Data
Imports Cylaza.Mediware.CAS.SqlDataLayer
Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain
Imports System.Net.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Runtime.CompilerServices
Imports Cylaza.Mediware.CAS.Domain.GeneralParameterBLL
Imports System, System.Math, System.Globalization
Imports System.Text.RegularExpressions

''' <summary>
''' Maintains one hospital insurance policy: header details such as policy, premium, limit,
''' beneficiary and address, plus the covered members (the self and dependents) edited in the
''' rprtHospInsurance repeater. The repeater footer is the entry row. AddRow checks it and merges it
''' into a DataTable rebuilt from every item. EditItem copies an item into the footer, DeleteRow
''' drops or flags an item, and ClearTxt empties the footer. Hidden fields carry state between
''' postbacks: hdnEditMode marks footer editing, hdnSlNo and hdnInsSlno identify a loaded policy,
''' and hdnUsedAmt records the used amount. Saving turns the header and every item, hidden deleted
''' ones included, into DTOs for InsuranceBLL. A date-filtered history repeater lists saved
''' policies, and its EditRow reloads one through RptrInsHospitalEdit.
''' </summary>
Public Class AddHospitalInsurance
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared helper for session checks, client script registration, dd/MM/yyyy date parsing and
    ''' formatting, and exception logging across every handler in the page.
    ''' </summary>
    Dim _genFun As New GenFunction
    Dim PatientDAL As New PatientDAL
    Dim _dt As New DataTable
    Dim _dtApp As New DataTable
    ''' <summary>
    ''' Page-level business object used by ItemCommand for detail lookups; btnSave, history loading
    ''' and RptrInsHospitalEdit create their own local instances instead.
    ''' </summary>
    Dim _InsuranceBLL As New InsuranceBLL

    ''' <summary>
    ''' Typed view of the request profile, cast from the context's profile object.
    ''' </summary>
    Protected ReadOnly Property Profile As Web.Profile.DefaultProfile
        Get
            Return DirectCast(Me.Context.Profile, Web.Profile.DefaultProfile)
        End Get
    End Property

    ''' <summary>
    ''' Typed view of the running application instance, cast from the context.
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance As ASP.global_asax
        Get
            Return DirectCast(Me.Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property


    ''' <summary>
    ''' Runs on every request. The first request seeds the page defaults; later postbacks only
    ''' restore the client-side relation state.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs before anything else so no handler work happens when the session check fails in the
        ' helper.
        _genFun.CheckSession()
        Try
            If Not Page.IsPostBack Then
                ' Stores the hospital decimal setting in a hidden field so client script can read
                ' it.
                hdnHocDecimal.Value = New InsuranceBLL().GetHospitalSettings().HospitalDecimal
                ' Invariant culture keeps the stamped date in dd/MM/yyyy with an AM/PM marker
                ' regardless of the server's culture settings.
                txtDate.Value = Date.Now.ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
                ' Binding an empty table makes the repeater render its footer, which is the only
                ' place where members can be entered.
                initializeRepeater()
                ' Passing True makes the history default to yesterday through today instead of
                ' requiring user-entered dates.
                GetHospitalInsuranceHistory(True)
            Else
                ' On postbacks the client relation lookup must be re-wired, because the page
                ' markup is re-rendered.
                _genFun.RunScript(Me, "LoadRelation();", True)
            End If
            ' Registered on every request so date pickers are attached after each render.
            _genFun.RunScript(Me, "DateFunction();Datepicker();", False)
            ' Re-enabled on each load, which undoes the disabling done after a successful save
            ' once the next request arrives.
            btnSave1.Disabled = False
        Catch ex As Exception
            ' Failures are logged with method name and URL and then swallowed, so the page still
            ' renders without an error message.
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl(), ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Binds an empty table whose columns name every field the member template and the later
    ''' rebuilds use, leaving only the header and footer on screen.
    ''' </summary>
    Public Sub initializeRepeater()

        Try
            Dim dtdata As New DataTable
            dtdata.Columns.Add("SLNO")
            dtdata.Columns.Add("INS_SLNO")
            dtdata.Columns.Add("HDN_SLNO")
            dtdata.Columns.Add("HDC_DEPENDENT")
            dtdata.Columns.Add("RE_CODE")
            dtdata.Columns.Add("HDC_CANCEL")
            dtdata.Columns.Add("HDC_MEMBERNAME")
            dtdata.Columns.Add("PT_NO")
            dtdata.Columns.Add("GENDER")
            dtdata.Columns.Add("DOB")
            dtdata.Columns.Add("AGE")
            dtdata.Columns.Add("DEPENDENT")
            dtdata.Columns.Add("RELATION")
            dtdata.Columns.Add("SAVE")
            dtdata.Columns.Add("DELETE")
            ' No rows are bound, so ItemDataBound only sees header and footer items and does none
            ' of its row work.
            rprtHospInsurance.DataSource = dtdata
            rprtHospInsurance.DataBind()
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl(), ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides the #divMessage element through a registered script block. An empty message
    ''' clears and hides it, and any other message is shown and, with bAutoHide, fades out after
    ''' 6000 ms.
    ''' </summary>
    Private Sub ShowMessage(ByVal sMessage As String, Optional ByVal bAutoHide As Boolean = True)
        Dim script As String
        If sMessage = "" Then
            script = "$('#divMessage').html('').hide();"
        Else
            ' The message text is placed inside single-quoted JavaScript as is, so a message must
            ' not contain its own single quote.
            script = "$('#divMessage').html('" & sMessage & "');$('#divMessage').show();"
            If bAutoHide = True Then
                script = script & "$('#divMessage').delay(6000).fadeOut('slow');"
            End If
        End If
        ' The script key is a second-resolution timestamp plus a VB random number, so two
        ' registrations in the same request get distinct keys and neither is discarded as a
        ' duplicate.
        System.Web.UI.ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), Date.Now.ToString("yyyyMMddHHmmss") & Rnd(500), script, True)
    End Sub

    ''' <summary>
    ''' Registers raw JavaScript, optionally wrapped in a jQuery ready handler so it runs only after
    ''' the DOM is built.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag = True Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        System.Web.UI.ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), Date.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub

    ''' <summary>
    ''' Fills display-only parts of each data row from its hidden fields. Header and footer items
    ''' are excluded by the item type test.
    ''' </summary>
    Protected Sub rprtHospInsurance_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles rprtHospInsurance.ItemDataBound
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            ' The gender select cannot bind its value declaratively, so it is set from the hidden
            ' copy of the stored value.
            CType(e.Item.FindControl("cmdGender"), HtmlControls.HtmlSelect).Value = CType(e.Item.FindControl("hdnGender"), HtmlControls.HtmlInputHidden).Value
            ' A dependent flag of "Y" shows Dependent; any other value, including empty, shows
            ' Self.
            If CType(e.Item.FindControl("hdnDependent"), HtmlControls.HtmlInputHidden).Value = "Y" Then
                CType(e.Item.FindControl("lblDependent"), Label).Text = "Dependent"
            Else
                CType(e.Item.FindControl("lblDependent"), Label).Text = "Self"
            End If
            ' A cancel flag of "Y" means the member is inactive.
            If CType(e.Item.FindControl("hdnCancel"), HtmlControls.HtmlInputHidden).Value = "Y" Then
                CType(e.Item.FindControl("lblActive"), Label).Text = "Inactive"
            Else
                CType(e.Item.FindControl("lblActive"), Label).Text = "Active"
            End If
            ' Val turns an empty or non-numeric flag into 0, so only a delete flag parsing to 1
            ' hides the row. Hidden rows stay in Items, so a later save still sends them with
            ' their delete flag.
            If Val(CType(e.Item.FindControl("hdnDelete"), HtmlControls.HtmlInputHidden).Value) = "1" Then
                e.Item.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles every member-grid command. AddRow and EditItem are in the first Select, DeleteRow in
    ''' the second, ClearTxt in the third. Each command matches only one case, so only one block
    ''' does work per postback.
    ''' </summary>
    Protected Sub rprtHospInsurance_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles rprtHospInsurance.ItemCommand
        Dim dt As New DataTable
        Dim dtTable As New DataTable
        Dim Row As DataRow
        Dim iSlNo As Integer = 0
        Dim dobDate As DateTime
        Try
            Dim DOB, NewDOB As String
            ' Working table with the same columns initializeRepeater binds. It is rebuilt from the
            ' rendered items on each command because the repeater itself keeps no data source
            ' between postbacks.
            With dtTable
                .Columns.Add("SlNo")
                .Columns.Add("INS_SLNO")
                .Columns.Add("HDN_SLNO")
                .Columns.Add("HDC_DEPENDENT")
                .Columns.Add("RE_CODE")
                .Columns.Add("HDC_CANCEL")
                .Columns.Add("HDC_MEMBERNAME")
                .Columns.Add("PT_NO")
                .Columns.Add("Gender")
                .Columns.Add("DOB")
                .Columns.Add("Age")
                .Columns.Add("DEPENDENT")
                .Columns.Add("RELATION")
                .Columns.Add("SAVE")
                .Columns.Add("DELETE")
            End With
            Select Case e.CommandName
                Case "AddRow"
                    ' Header fields must pass first, because a member row cannot be accepted
                    ' against an incomplete policy.
                    If Validate() = False Then
                        Exit Sub
                    Else

                        ' The repeater's last child control is its footer item, which holds the
                        ' entry inputs. Lookups through it reach the footer's controls.
                        Dim Lastitem As Control = rprtHospInsurance.Controls(rprtHospInsurance.Controls.Count - 1).Controls(0)
                        ' A patient number is optional. When one is given, it must match exactly
                        ' one patient: zero rows or two or more rows both stop the add. A Nothing
                        ' result skips the check.
                        If CType(Lastitem.FindControl("txtBPtNo"), HtmlControls.HtmlInputText).Value.Trim.Length > 0 Then
                            dt = New InsuranceBLL().GetPatient(CType(Lastitem.FindControl("txtBPtNo"), HtmlControls.HtmlInputText).Value.Trim)
                            If Not IsNothing(dt) Then
                                If dt.Rows.Count > 0 Then
                                    If dt.Rows.Count > 1 Then
                                        _genFun.RunScript(Me, "ShowError('Warning','Enter valid patient no.');", False)
                                        CType(Lastitem.FindControl("txtBPtNo"), HtmlControls.HtmlInputText).Focus()
                                        Exit Sub
                                    End If
                                Else
                                    _genFun.RunScript(Me, "ShowError('Warning','Enter valid patient no.');", False)
                                    CType(Lastitem.FindControl("txtBPtNo"), HtmlControls.HtmlInputText).Focus()
                                    Exit Sub
                                End If
                            End If
                        End If

                        If CType(Lastitem.FindControl("txtBName"), HtmlControls.HtmlInputText).Value.Trim.Length = 0 Then
                            _genFun.RunScript(Me, "ShowError('Warning','Name cannot be empty.');", False)
                            CType(Lastitem.FindControl("txtBName"), HtmlControls.HtmlInputText).Focus()
                            Exit Sub
                        End If
                        ' Index 0 of the gender select is its placeholder entry, so it counts as
                        ' no selection.
                        If CType(Lastitem.FindControl("cmdGender"), HtmlControls.HtmlSelect).SelectedIndex = 0 Then
                            _genFun.RunScript(Me, "ShowError('Warning','Select any gender.');", False)
                            CType(Lastitem.FindControl("cmdGender"), HtmlControls.HtmlSelect).Focus()
                            Exit Sub
                        End If
                        If CType(Lastitem.FindControl("txtDOB"), HtmlControls.HtmlInputText).Value.Trim.Length = 0 Then
                            _genFun.RunScript(Me, "ShowError('Warning','Date of Birth cannot be empty.');", False)
                            CType(Lastitem.FindControl("txtDOB"), HtmlControls.HtmlInputText).Focus()
                            Exit Sub
                        End If

                        DOB = CType(Lastitem.FindControl("txtDOB"), HtmlControls.HtmlInputText).Value.Trim
                        ' The date must parse as dd/MM/yyyy and must not be later than now. For
                        ' example, tomorrow's date is rejected even though it parses.
                        If Not _genFun.ConvertToDate(DOB, dobDate, "dd/MM/yyyy") Then
                            _genFun.RunScript(Me, "ShowError('Warning','Error in date of birth.');", False)
                            Exit Sub
                        Else
                            If (DateTime.Compare(dobDate, Date.Now) > 0) Then
                                _genFun.RunScript(Me, "ShowError('Warning','Date of Birth should not be future date.');", False)
                                CType(Lastitem.FindControl("txtDOB"), HtmlControls.HtmlInputText).Focus()
                                Exit Sub
                            End If
                        End If

                        ' A dependent needs a relation code in the hidden field that the client
                        ' lookup fills. A self row has both relation fields cleared so no stale
                        ' relation is carried into the row.
                        If CType(Lastitem.FindControl("chkDependent"), HtmlControls.HtmlInputCheckBox).Checked = True Then
                            If CType(Lastitem.FindControl("hdnFootRelation"), HtmlControls.HtmlInputHidden).Value = "" Then
                                _genFun.RunScript(Me, "ShowError('Warning','Relation should be select.');", False)
                                CType(Lastitem.FindControl("txtRelation"), HtmlControls.HtmlInputText).Focus()
                                Exit Sub
                            End If
                        Else
                            CType(Lastitem.FindControl("hdnFootRelation"), HtmlControls.HtmlInputHidden).Value = ""
                            CType(Lastitem.FindControl("txtRelation"), HtmlControls.HtmlInputText).Value = ""
                        End If


                        ' First pass: a scratch table holding only serial, name, dependent flag
                        ' and patient number, used purely for the self and duplicate checks below.
                        ' It is discarded afterwards.
                        dtTable.Clear()
                        iSlNo = 0
                        For i As Integer = 0 To rprtHospInsurance.Items.Count - 1
                            Row = dtTable.NewRow
                            iSlNo = iSlNo + 1
                            Row("SlNo") = iSlNo
                            Row("HDN_SLNO") = CType(rprtHospInsurance.Items(i).FindControl("hdnSlNo"), HtmlControls.HtmlInputHidden).Value
                            Row("HDC_MEMBERNAME") = CType(rprtHospInsurance.Items(i).FindControl("lblName"), Label).Text
                            Row("HDC_DEPENDENT") = CType(rprtHospInsurance.Items(i).FindControl("hdnDependent"), HtmlControls.HtmlInputHidden).Value
                            Row("PT_NO") = CType(rprtHospInsurance.Items(i).FindControl("lblPtNo"), Label).Text
                            dtTable.Rows.Add(Row)
                        Next

                        'Self Check Condition
                            If hdnEditMode.Value <> "E" Then
                                ' In add mode the footer row is appended as a candidate so the
                                ' counts below include it. In edit mode the row being edited is
                                ' already among the items, so nothing is appended.
                                Row = dtTable.NewRow()
                                iSlNo = iSlNo + 1
                                Row("SlNo") = iSlNo
                                Row("HDN_SLNO") = CType(Lastitem.FindControl("hdnFootSlNo"), HtmlControls.HtmlInputHidden).Value
                                Row("HDC_MEMBERNAME") = CType(Lastitem.FindControl("txtBName"), HtmlControls.HtmlInputText).Value
                                If CType(Lastitem.FindControl("chkDependent"), HtmlControls.HtmlInputCheckBox).Checked = True Then
                                    Row("HDC_DEPENDENT") = "Y"
                                Else
                                    Row("HDC_DEPENDENT") = "N"
                                End If
                                Row("PT_NO") = CType(Lastitem.FindControl("txtBPtNo"), HtmlControls.HtmlInputText).Value.Trim
                                dtTable.Rows.Add(Row)
                            End If

                            ' Self rule. Adding a self when one already exists gives two 'N' rows,
                            ' a count of 2, and the add is refused. Adding a dependent needs at
                            ' least one 'N' row; in add mode the footer row is 'Y', so an existing
                            ' self is required. Edit mode skips the self-count check for a self
                            ' row.
                            If CType(Lastitem.FindControl("chkDependent"), HtmlControls.HtmlInputCheckBox).Checked = False Then
                                If hdnEditMode.Value <> "E" Then
                                    Dim Selfcheck As Integer = dtTable.Select("HDC_DEPENDENT='N'").Count
                                    If Selfcheck > 1 Then
                                        _genFun.RunScript(Me, "ShowError('Warning','Already self added.');", False)
                                        CType(Lastitem.FindControl("chkDependent"), HtmlControls.HtmlInputCheckBox).Focus()
                                        Exit Sub
                                    End If
                                End If
                            Else
                                If dtTable.Select("HDC_DEPENDENT='N'").Count = 0 Then
                                    _genFun.RunScript(Me, "ShowError('Warning','Add self');", False)
                                    CType(Lastitem.FindControl("chkDependent"), HtmlControls.HtmlInputCheckBox).Focus()
                                    Exit Sub
                                End If
                            End If

                            ' Duplicate patient rule. In add mode the candidate row is in the
                            ' table, so a count above 1 means another row already has the number.
                            ' In edit mode the row's own HDN_SLNO is excluded and any remaining
                            ' match refuses the change.
                            If CType(Lastitem.FindControl("txtBPtNo"), HtmlControls.HtmlInputText).Value.Trim.Length > 0 Then
                                If hdnEditMode.Value <> "E" Then
                                    If dtTable.Select("PT_NO='" & CType(Lastitem.FindControl("txtBPtNo"), HtmlControls.HtmlInputText).Value & "' ").Count > 1 Then
                                        _genFun.RunScript(Me, "ShowError('Warning','Already added patient');", False)
                                        Exit Sub
                                    End If
                                Else
                                    If dtTable.Select("PT_NO='" & CType(Lastitem.FindControl("txtBPtNo"), HtmlControls.HtmlInputText).Value & "' AND HDN_SLNO<>'" & CType(Lastitem.FindControl("hdnFootSlNo"), HtmlControls.HtmlInputHidden).Value & "' ").Count <> 0 Then
                                        _genFun.RunScript(Me, "ShowError('Warning','Already added patient');", False)
                                        CType(Lastitem.FindControl("txtBPtNo"), HtmlControls.HtmlInputText).Focus()
                                        Exit Sub
                                    End If
                                End If
                            End If


                        Lastitem = Nothing

                        ' Second pass rebuilds the full table from the items. iHdnSlno ends as the
                        ' last item's hdnSlNo and numbers a new row; for example, last item 3
                        ' gives the new row 4.
                        Dim iHdnSlno As Integer = 0
                        With rprtHospInsurance
                            dtTable.Clear()
                            iSlNo = 0
                            iHdnSlno = 0
                            For i As Integer = 0 To rprtHospInsurance.Items.Count - 1
                                Row = dtTable.NewRow
                                iSlNo = iSlNo + 1
                                Row("SlNo") = iSlNo
                                Row("INS_SLNO") = CType(.Items(i).FindControl("hdnInsSlno"), HtmlControls.HtmlInputHidden).Value
                                Row("HDN_SLNO") = CType(.Items(i).FindControl("hdnSlNo"), HtmlControls.HtmlInputHidden).Value
                                iHdnSlno = Val(CType(.Items(i).FindControl("hdnSlNo"), HtmlControls.HtmlInputHidden).Value)
                                Row("HDC_DEPENDENT") = CType(.Items(i).FindControl("hdnDependent"), HtmlControls.HtmlInputHidden).Value
                                Row("RE_CODE") = CType(.Items(i).FindControl("hdnRelation"), HtmlControls.HtmlInputHidden).Value
                                Row("HDC_CANCEL") = CType(.Items(i).FindControl("hdnCancel"), HtmlControls.HtmlInputHidden).Value
                                Row("HDC_MEMBERNAME") = CType(.Items(i).FindControl("lblName"), Label).Text
                                Row("PT_NO") = CType(.Items(i).FindControl("lblPtNo"), Label).Text
                                Row("Gender") = CType(.Items(i).FindControl("hdnGender"), HtmlControls.HtmlInputHidden).Value
                                ' Each stored date of birth is re-parsed and re-formatted as
                                ' dd/MM/yyyy. An empty one leaves the DOB column blank, and an
                                ' unparseable one aborts the whole add.
                                DOB = CType(.Items(i).FindControl("lblDOB"), Label).Text.Trim
                                If DOB <> "" Then
                                    If Not _genFun.ConvertToDate(DOB, dobDate, "dd/MM/yyyy") Then
                                        _genFun.RunScript(Me, "ShowError('Warning','Error in dob.');", False)
                                        Exit Sub
                                    Else
                                        Row("DOB") = _genFun.GetDateString(dobDate, "dd/MM/yyyy")
                                    End If
                                End If
                                Row("Age") = CType(.Items(i).FindControl("lblAge"), Label).Text
                                Row("RELATION") = CType(.Items(i).FindControl("lblRelation"), Label).Text
                                Row("SAVE") = CType(.Items(i).FindControl("hdnSave"), HtmlControls.HtmlInputHidden).Value
                                Row("DELETE") = CType(.Items(i).FindControl("hdnDelete"), HtmlControls.HtmlInputHidden).Value
                                dtTable.Rows.Add(Row)
                            Next
                        End With

                        ' hdnFootRowNum is set by EditItem from the edited item's row number. If
                        ' that number equals a SlNo assigned above, the matching row is updated in
                        ' place. This relies on the displayed row number following the same 1..n
                        ' order as the items.
                        Dim footitem As Control = rprtHospInsurance.Controls(rprtHospInsurance.Controls.Count - 1).Controls(0)
                        If dtTable.Select("SlNo='" & CType(footitem.FindControl("hdnFootRowNum"), HtmlControls.HtmlInputHidden).Value & "'").Count <> 0 Then
                            Row = dtTable.Select("SlNo='" & CType(footitem.FindControl("hdnFootRowNum"), HtmlControls.HtmlInputHidden).Value & "'").FirstOrDefault
                            hdnEditMode.Value = ""
                            Row("SAVE") = CType(footitem.FindControl("hdnFootSave"), HtmlControls.HtmlInputHidden).Value
                            Row("DELETE") = CType(footitem.FindControl("hdnFootDelete"), HtmlControls.HtmlInputHidden).Value
                            Row("HDN_SLNO") = CType(footitem.FindControl("hdnFootSlNo"), HtmlControls.HtmlInputHidden).Value

                        Else
                            ' New member: SAVE 0 marks it as not yet stored, which later lets
                            ' DeleteRow drop it outright. DELETE 0 keeps it visible.
                            Row = dtTable.NewRow
                            iSlNo = iSlNo + 1
                            Row("SlNo") = iSlNo
                            Row("SAVE") = 0
                            Row("DELETE") = 0
                            Row("HDN_SLNO") = iHdnSlno + 1
                        End If
                        ' From here on, footer values are written into whichever row was chosen:
                        ' the existing edited row or the new one.
                        Row("INS_SLNO") = CType(footitem.FindControl("hdnFootInsSlno"), HtmlControls.HtmlInputHidden).Value
                        Row("HDC_DEPENDENT") = CType(footitem.FindControl("hdnFootDependent"), HtmlControls.HtmlInputHidden).Value

                        ' The checkbox decides the dependent flag, overriding the hidden value
                        ' copied just above.
                        If CType(footitem.FindControl("chkDependent"), HtmlControls.HtmlInputCheckBox).Checked = True Then
                            Row("HDC_DEPENDENT") = "Y"
                        Else
                            Row("HDC_DEPENDENT") = "N"
                            ' Entering a self member also copies the name into the header
                            ' beneficiary field, which Validate requires, and clears and disables
                            ' the relation inputs on the client.
                            txtName.Value = CType(footitem.FindControl("txtBName"), HtmlControls.HtmlInputText).Value
                            _genFun.RunScript(Me, "$('#rprtHospInsurance_txtRelation').prop('disabled','true');", False)
                            _genFun.RunScript(Me, "$('#rprtHospInsurance_hdnFootRelation').val('');", False)
                            _genFun.RunScript(Me, "$('#rprtHospInsurance_txtRelation').val('');", False)
                        End If
                        Row("RE_CODE") = CType(footitem.FindControl("hdnFootRelation"), HtmlControls.HtmlInputHidden).Value
                        ' The status select's value goes straight into the cancel flag, which
                        ' ItemDataBound shows as Inactive when it is "Y".
                        Row("HDC_CANCEL") = CType(footitem.FindControl("cmdActive"), HtmlControls.HtmlSelect).Value
                        Row("HDC_MEMBERNAME") = CType(footitem.FindControl("txtBName"), HtmlControls.HtmlInputText).Value
                        Row("PT_NO") = CType(footitem.FindControl("txtBPtNo"), HtmlControls.HtmlInputText).Value
                        Row("Gender") = CType(footitem.FindControl("cmdGender"), HtmlControls.HtmlSelect).Value

                        DOB = CType(footitem.FindControl("txtDOB"), HtmlControls.HtmlInputText).Value.Trim
                        If DOB <> "" Then
                            If Not _genFun.ConvertToDate(DOB, dobDate, "dd/MM/yyyy") Then
                                _genFun.RunScript(Me, "ShowError('Warning','Error in dob.');", False)
                                Exit Sub
                            Else
                                Row("DOB") = _genFun.GetDateString(dobDate, "dd/MM/yyyy")
                            End If
                        End If
                        Row("Age") = CType(footitem.FindControl("txtAge"), HtmlControls.HtmlInputText).Value.Trim
                        Row("RELATION") = CType(footitem.FindControl("txtRelation"), HtmlControls.HtmlInputText).Value.Trim
                        ' Only a new row needs adding; an edited row is already in the table.
                        If dtTable.Select("SlNo='" & CType(footitem.FindControl("hdnFootRowNum"), HtmlControls.HtmlInputHidden).Value & "'").Count = 0 Then
                            dtTable.Rows.Add(Row)
                        End If

                        footitem = Nothing
                        ' Rebinding renders the merged table; edit mode is then cleared so the
                        ' next AddRow is treated as a new member.
                        dtTable.AcceptChanges()
                        rprtHospInsurance.DataSource = dtTable
                        rprtHospInsurance.DataBind()
                        hdnEditMode.Value = ""
                    End If
                Case "EditItem"
                    ' Marks the footer as editing, so the next AddRow updates instead of adding
                    ' and uses the edit-mode checks.
                    hdnEditMode.Value = "E"
                    With rprtHospInsurance
                        For i As Integer = 0 To rprtHospInsurance.Items.Count - 1
                            ' The command argument is compared with each item's displayed row
                            ' number to find the item to edit.
                            If (e.CommandArgument = CType(.Items(i).FindControl("lblRowNum"), Label).Text) Then
                                Dim Lastitem As Control = rprtHospInsurance.Controls(rprtHospInsurance.Controls.Count - 1).Controls(0)
                                ' For a stored member, the policy's detail rows are fetched by
                                ' hdnSlNo. If any of them has a used amount above 0 and this
                                ' member is active with a patient number, the footer's identity
                                ' fields are disabled on the client.
                                If CType(rprtHospInsurance.Items(i).FindControl("hdnSave"), HtmlControls.HtmlInputHidden).Value = "1" Then
                                    Dim InsSlno As String = hdnSlNo.Value
                                    dt = _InsuranceBLL.GetHospInsuranceDetailList(InsSlno, "")
                                    If dt.Select("HIN_USEDAMT>0").Length > 0 Then
                                        If CType(rprtHospInsurance.Items(i).FindControl("hdnCancel"), HtmlControls.HtmlInputHidden).Value = "N" Then
                                            If CType(rprtHospInsurance.Items(i).FindControl("lblPtNo"), Label).Text.Trim.Length > 0 Then
                                                _genFun.RunScript(Me, "$('#rprtHospInsurance_txtBPtNo').attr('disabled', true);", False)
                                                _genFun.RunScript(Me, "$('#rprtHospInsurance_cmdActive').attr('disabled', true);", False)
                                                _genFun.RunScript(Me, "$('#rprtHospInsurance_txtBName').attr('disabled', true);", False)
                                                _genFun.RunScript(Me, "$('#rprtHospInsurance_txtDOB').attr('disabled', true);", False)
                                                _genFun.RunScript(Me, "$('#rprtHospInsurance_cmdGender').attr('disabled', true);", False)
                                                _genFun.RunScript(Me, "$('#rprtHospInsurance_txtAge').attr('disabled', true);", False)
                                            End If
                                        End If
                                    End If
                                End If

                                ' Hidden keys, flags and the row number are copied into the footer
                                ' so AddRow can write back to the same row and keep its serial,
                                ' save and delete state.
                                CType(Lastitem.FindControl("hdnFootInsSlno"), HtmlControls.HtmlInputHidden).Value = CType(rprtHospInsurance.Items(i).FindControl("hdnInsSlno"), HtmlControls.HtmlInputHidden).Value
                                CType(Lastitem.FindControl("hdnFootCancel"), HtmlControls.HtmlInputHidden).Value = CType(rprtHospInsurance.Items(i).FindControl("hdnCancel"), HtmlControls.HtmlInputHidden).Value
                                CType(Lastitem.FindControl("hdnFootSave"), HtmlControls.HtmlInputHidden).Value = CType(rprtHospInsurance.Items(i).FindControl("hdnSave"), HtmlControls.HtmlInputHidden).Value
                                CType(Lastitem.FindControl("hdnFootSlNo"), HtmlControls.HtmlInputHidden).Value = CType(rprtHospInsurance.Items(i).FindControl("hdnSlNo"), HtmlControls.HtmlInputHidden).Value
                                CType(Lastitem.FindControl("hdnFootDependent"), HtmlControls.HtmlInputHidden).Value = CType(rprtHospInsurance.Items(i).FindControl("hdnDependent"), HtmlControls.HtmlInputHidden).Value
                                CType(Lastitem.FindControl("hdnFootRelation"), HtmlControls.HtmlInputHidden).Value = CType(rprtHospInsurance.Items(i).FindControl("hdnRelation"), HtmlControls.HtmlInputHidden).Value
                                CType(Lastitem.FindControl("hdnFootDelete"), HtmlControls.HtmlInputHidden).Value = CType(rprtHospInsurance.Items(i).FindControl("hdnDelete"), HtmlControls.HtmlInputHidden).Value
                                CType(Lastitem.FindControl("hdnFootGender"), HtmlControls.HtmlInputHidden).Value = CType(rprtHospInsurance.Items(i).FindControl("hdnGender"), HtmlControls.HtmlInputHidden).Value
                                CType(Lastitem.FindControl("hdnFootRowNum"), HtmlControls.HtmlInputHidden).Value = CType(rprtHospInsurance.Items(i).FindControl("lblRowNum"), Label).Text
                                CType(Lastitem.FindControl("txtBName"), HtmlControls.HtmlInputText).Value = CType(rprtHospInsurance.Items(i).FindControl("lblName"), Label).Text
                                CType(Lastitem.FindControl("txtBPtNo"), HtmlControls.HtmlInputText).Value = CType(rprtHospInsurance.Items(i).FindControl("lblPtNo"), Label).Text
                                CType(Lastitem.FindControl("cmdGender"), HtmlControls.HtmlSelect).Value = CType(rprtHospInsurance.Items(i).FindControl("hdnGender"), HtmlControls.HtmlInputHidden).Value
                                NewDOB = CType(rprtHospInsurance.Items(i).FindControl("lblDOB"), Label).Text.Trim

                                ' A stored date of birth that does not parse stops the copy here,
                                ' leaving the footer partly filled.
                                If Not _genFun.ConvertToDate(NewDOB, dobDate, "dd/MM/yyyy") Then
                                    _genFun.RunScript(Me, "ShowError('Warning','Error in dob..');", False)
                                    Exit Sub
                                Else
                                    CType(Lastitem.FindControl("txtDOB"), HtmlControls.HtmlInputText).Value = _genFun.GetDateString(dobDate, "dd/MM/yyyy")
                                End If

                                CType(Lastitem.FindControl("txtAge"), HtmlControls.HtmlInputText).Value = CType(rprtHospInsurance.Items(i).FindControl("lblAge"), Label).Text

                                ' The dependent checkbox is locked in both branches, so editing
                                ' cannot change a member between self and dependent. The relation
                                ' stays editable only for dependents.
                                If CType(rprtHospInsurance.Items(i).FindControl("hdnDependent"), HtmlControls.HtmlInputHidden).Value = "Y" Then
                                    CType(Lastitem.FindControl("chkDependent"), HtmlControls.HtmlInputCheckBox).Checked = True
                                    CType(Lastitem.FindControl("chkDependent"), HtmlControls.HtmlInputCheckBox).Disabled = True
                                    CType(Lastitem.FindControl("txtRelation"), HtmlControls.HtmlInputText).Disabled = False
                                    CType(Lastitem.FindControl("txtRelation"), HtmlControls.HtmlInputText).Value = CType(rprtHospInsurance.Items(i).FindControl("lblRelation"), Label).Text
                                Else
                                    CType(Lastitem.FindControl("chkDependent"), HtmlControls.HtmlInputCheckBox).Checked = False
                                    CType(Lastitem.FindControl("txtRelation"), HtmlControls.HtmlInputText).Value = ""
                                    CType(Lastitem.FindControl("chkDependent"), HtmlControls.HtmlInputCheckBox).Disabled = True
                                    CType(Lastitem.FindControl("txtRelation"), HtmlControls.HtmlInputText).Disabled = True
                                End If

                                CType(Lastitem.FindControl("cmdActive"), HtmlControls.HtmlSelect).Value = CType(rprtHospInsurance.Items(i).FindControl("hdnCancel"), HtmlControls.HtmlInputHidden).Value
                                Exit For
                            End If
                        Next
                    End With
            End Select

            Select Case e.CommandName
                'Delete Existing Row
                Case "DeleteRow"
                    ' Keeps every item except the target, unless the target is stored (hdnSave 1).
                    ' An unsaved target is simply dropped. A stored one is kept and flagged, so
                    ' ItemDataBound hides it and a save sends the flag to the data layer.
                    With rprtHospInsurance
                        dtTable.Clear()
                        iSlNo = 0
                        For i As Integer = 0 To rprtHospInsurance.Items.Count - 1
                            If (e.CommandArgument <> CType(.Items(i).FindControl("lblRowNum"), Label).Text) Or CType(rprtHospInsurance.Items(i).FindControl("hdnSave"), HtmlControls.HtmlInputHidden).Value = 1 Then
                                Row = dtTable.NewRow
                                Row("INS_SLNO") = CType(.Items(i).FindControl("hdnInsSlno"), HtmlControls.HtmlInputHidden).Value
                                Row("HDN_SLNO") = CType(.Items(i).FindControl("hdnSlNo"), HtmlControls.HtmlInputHidden).Value
                                Row("HDC_DEPENDENT") = CType(.Items(i).FindControl("hdnDependent"), HtmlControls.HtmlInputHidden).Value
                                Row("RE_CODE") = CType(.Items(i).FindControl("hdnRelation"), HtmlControls.HtmlInputHidden).Value
                                Row("HDC_CANCEL") = CType(.Items(i).FindControl("hdnCancel"), HtmlControls.HtmlInputHidden).Value
                                Row("HDC_MEMBERNAME") = CType(.Items(i).FindControl("lblName"), Label).Text
                                Row("PT_NO") = CType(.Items(i).FindControl("lblPtNo"), Label).Text
                                Row("Gender") = CType(.Items(i).FindControl("hdnGender"), HtmlControls.HtmlInputHidden).Value
                                DOB = CType(.Items(i).FindControl("lblDOB"), Label).Text.Trim
                                If DOB <> "" Then
                                    If Not _genFun.ConvertToDate(DOB, dobDate, "dd/MM/yyyy") Then
                                        _genFun.RunScript(Me, "ShowError('Warning','Error in dob.');", False)
                                        Exit Sub
                                    Else
                                        Row("DOB") = _genFun.GetDateString(dobDate, "dd/MM/yyyy")
                                    End If
                                End If
                                Row("Age") = CType(.Items(i).FindControl("lblAge"), Label).Text
                                Row("RELATION") = CType(.Items(i).FindControl("lblRelation"), Label).Text
                                Row("DELETE") = CType(.Items(i).FindControl("hdnDelete"), HtmlControls.HtmlInputHidden).Value
                                Row("SAVE") = CType(.Items(i).FindControl("hdnSave"), HtmlControls.HtmlInputHidden).Value
                                If e.CommandArgument = CType(.Items(i).FindControl("lblRowNum"), Label).Text Then
                                    Dim InsSlno As String = hdnSlNo.Value
                                    dt = _InsuranceBLL.GetHospInsuranceDetailList(InsSlno, "")
                                    ' A stored member with a patient number cannot be removed once
                                    ' any detail row of the loaded policy shows a used amount
                                    ' above 0.
                                    If dt.Select("HIN_USEDAMT>0").Length > 0 Then
                                        If CType(rprtHospInsurance.Items(i).FindControl("lblPtNo"), Label).Text.Trim.Length > 0 Then
                                            _genFun.RunScript(Me, "ShowError('Warning','Cannot delete.');", False)
                                            Exit Sub
                                        End If
                                    End If
                                    ' The self row can never be removed; only dependents can.
                                    If Row("HDC_DEPENDENT") = "N" Then
                                        _genFun.RunScript(Me, "ShowError('Warning','Cannot remove the benificary');", False)
                                        Exit Sub
                                    End If
                                    Row("DELETE") = 1
                                End If
                                ' Kept rows are renumbered 1..n, closing the gap left by a dropped
                                ' row. The final count is also stored in the session.
                                iSlNo = iSlNo + 1
                                Row("SlNo") = iSlNo
                                Session("Slno") = iSlNo
                                dtTable.Rows.Add(Row)
                            End If
                        Next
                    End With
                    dtTable.AcceptChanges()
                    rprtHospInsurance.DataSource = dtTable
                    rprtHospInsurance.DataBind()
            End Select

            Select Case e.CommandName
                'Clear Footer Values
                Case "ClearTxt"
                    ' Resets the footer to a blank entry row and leaves edit mode. It also
                    ' re-enables the inputs that EditItem may have locked.
                    hdnEditMode.Value = ""
                    Dim item As Control = rprtHospInsurance.Controls(rprtHospInsurance.Controls.Count - 1).Controls(0)
                    CType(item.FindControl("hdnFootRowNum"), HtmlControls.HtmlInputHidden).Value = ""
                    CType(item.FindControl("hdnFootSave"), HtmlControls.HtmlInputHidden).Value = ""
                    CType(item.FindControl("hdnFootDelete"), HtmlControls.HtmlInputHidden).Value = ""
                    CType(item.FindControl("hdnFootSlNo"), HtmlControls.HtmlInputHidden).Value = ""
                    CType(item.FindControl("hdnFootInsSlno"), HtmlControls.HtmlInputHidden).Value = ""
                    CType(item.FindControl("hdnFootDependent"), HtmlControls.HtmlInputHidden).Value = ""
                    CType(item.FindControl("hdnFootRelation"), HtmlControls.HtmlInputHidden).Value = ""
                    CType(item.FindControl("cmdActive"), HtmlControls.HtmlSelect).Value = ""
                    CType(item.FindControl("txtBName"), HtmlControls.HtmlInputText).Value = ""
                    CType(item.FindControl("txtBPtNo"), HtmlControls.HtmlInputText).Value = ""
                    CType(item.FindControl("cmdGender"), HtmlControls.HtmlSelect).SelectedIndex = 0
                    CType(item.FindControl("txtDOB"), HtmlControls.HtmlInputText).Value = ""
                    CType(item.FindControl("txtAge"), HtmlControls.HtmlInputText).Value = ""
                    CType(item.FindControl("txtRelation"), HtmlControls.HtmlInputText).Value = ""
                    CType(item.FindControl("txtBPtNo"), HtmlControls.HtmlInputText).Disabled = False
                    CType(item.FindControl("chkDependent"), HtmlControls.HtmlInputCheckBox).Disabled = False
                    CType(item.FindControl("txtRelation"), HtmlControls.HtmlInputText).Disabled = False
                    item = Nothing
            End Select
        Catch ex As Exception
            ' Any failure in a command is logged and swallowed, leaving the grid as rendered
            ' before the command.
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl(), ex, "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Turns a bound date value into dd/MM/yyyy text. DBNull and unrecognised types give an empty
    ''' string, and a Date is formatted directly. A string is parsed and re-formatted; an
    ''' unparseable string raises a client warning and leaves the result unassigned, as does an
    ''' empty string.
    ''' </summary>
    Protected Function DateNullCheck(ByVal ObjDate As Object) As String
        Dim DateValue As String
        If IsDBNull(ObjDate) Then
            DateValue = ""
        ElseIf TypeOf (ObjDate) Is Date Then
            DateValue = _genFun.GetDateString(ObjDate, "dd/MM/yyyy")
        ElseIf TypeOf (ObjDate) Is String Then
            If ObjDate <> "" Then
                Dim dobDate As DateTime
                Dim DateString As String
                DateString = CType(ObjDate, String)
                If Not _genFun.ConvertToDate(DateString, dobDate, "dd/MM/yyyy") Then
                    _genFun.RunScript(Me, "ShowError('Warning','Error in DOB.');", False)
                Else
                    DateValue = _genFun.GetDateString(dobDate, "dd/MM/yyyy")
                End If
            End If
        Else
            DateValue = ""
        End If
        Return DateValue
    End Function

    ''' <summary>
    ''' When no insurance is selected yet, a lookup token is generated: a yyMMddhhmmss timestamp
    ''' plus a random number from 1 to 1499, left-padded to four digits. For example, 37 becomes
    ''' 0037. The list is then loaded for the session's hospital code.
    ''' </summary>
    Protected Sub btnInsuranceSelector_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInsuranceSelector.ServerClick
        Try
            If hdnActiveUniqueNo.Value = "" Then
                Dim r As New Random()
                hdnRandomNo.Value = DateTime.Now.ToString("yyMMddhhmmss") & r.Next(1, 1500).ToString().PadLeft(4, "0"c)
            End If
            GetInsurancelist("", Session("HoCode"), hdnRandomNo.Value, False, "")
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl(), ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Loads insurances through the pharmacy business object and binds them to the selector. When
    ''' rows come back, the new-insurance button is hidden; when none do, the list is emptied and
    ''' the button shown.
    ''' </summary>
    Private Sub GetInsurancelist(ByVal ptno As String, ByVal mhcode As String, ByVal RandomValue As String, Optional ByVal flag As Boolean = False, Optional ByVal cuCode As String = "")
        Dim _bll As New PharmacyBLL
        Dim dt As New DataTable
        Try
            dt = _bll.GetInsuranceList(ptno, mhcode, RandomValue, "", "", "")
            If dt.Rows.Count > 0 Then
                rptinsurancelist.DataSource = dt
                rptinsurancelist.DataBind()
                With rptinsurancelist
                    For i As Integer = 0 To rptinsurancelist.Items.Count - 1
                        ' A non-zero hdnUsedAmt, set when a loaded policy has usage, hides every
                        ' selection checkbox and the .notdocview elements, so the selection cannot
                        ' be changed.
                        If Val(hdnUsedAmt.Value) <> 0 Then
                            _genFun.RunScript(Me, "$('.notdocview').hide();", True)
                            CType(.Items(i).FindControl("chkSelect"), HtmlControls.HtmlInputCheckBox).Visible = False
                        Else
                            _genFun.RunScript(Me, "$('.notdocview').show();", True)
                            CType(.Items(i).FindControl("chkSelect"), HtmlControls.HtmlInputCheckBox).Visible = True
                        End If
                    Next
                End With
                _genFun.RunScript(Me, "$('#btnNewInsurance').css('visibility','hidden');", True)
            Else

                rptinsurancelist.DataSource = Nothing
                rptinsurancelist.DataBind()
                _genFun.RunScript(Me, "$('#btnNewInsurance').css('visibility','visible');", True)
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl(), ex, "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Reloads the insurance list using the already selected unique number and opens the selection
    ''' dialog.
    ''' </summary>
    Protected Sub btbindinsurancegrid_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btbindinsurancegrid.ServerClick
        Try
            GetInsurancelist("", Session("HoCode"), hdnActiveUniqueNo.Value, False, "")
            _genFun.RunScript(Me, "  $('#divInsuranceOpen').dialog('open');", True)
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl(), ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Checks header fields in order and stops at the first failure. Each failure shows a warning,
    ''' focuses the field and returns False.
    ''' </summary>
    Protected Function Validate() As Boolean
        If txtInsurance.Value = "" Then
            _genFun.RunScript(Me, "ShowError('Warning','Select any policy');", False)
            btnInsurance.Focus()
            Return False
        ElseIf txtPremium.Value = "" Then
            _genFun.RunScript(Me, "ShowError('Warning','Premium amount cannot be blank');", False)
            txtPremium.Focus()
            Return False
        ElseIf txtPremium.Value = "0.00" Then
            _genFun.RunScript(Me, "ShowError('Warning','Premium amount cannot be zero');", False)
            txtPremium.Focus()
            Return False
        ElseIf txtMaxLimit.Value = "" Then
            _genFun.RunScript(Me, "ShowError('Warning','Maximum limit cannot be blank');", False)
            txtMaxLimit.Focus()
            Return False
        ElseIf txtMaxLimit.Value = 0 Then
            _genFun.RunScript(Me, "ShowError('Warning','Maximum limit cannot be zero');", False)
            txtMaxLimit.Focus()
            Return False
        ElseIf Val(txtPremium.Value) >= Val(txtMaxLimit.Value) Then
            _genFun.RunScript(Me, "ShowError('Warning','Maxlimit should be greater that premium amount.');", False)
            txtMaxLimit.Focus()
            Return False
        ElseIf txtName.Value = "" Then
            _genFun.RunScript(Me, "ShowError('Warning','Enter beneficiary name.');", False)
            txtName.Focus()
            Return False
        Else
            Dim phoneNo As String = txtMobile.Value
            ' A mobile shorter than 10 characters is refused. Exactly 14 characters must match
            ' CheckPhoneNumber, such as +91, a space and ten digits. Other lengths of 10 or more
            ' pass unchecked.
            If phoneNo.Length < 10 Then
                _genFun.RunScript(Me, "ShowError('Warning','Please enter a valid mobile number');", False)
                txtMobile.Focus()
                Return False
            ElseIf phoneNo.Length = 14 AndAlso Not CheckPhoneNumber(phoneNo) Then
                _genFun.RunScript(Me, "ShowError('Warning','Please enter a valid mobile number');", False)
                txtMobile.Focus()
                Return False
            ElseIf txtMobile.Value = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Enter beneficiary mobile no. ');", False)
                txtMobile.Focus()
                Return False
            ElseIf txtAdd1.Value = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Enter beneficiary address ');", False)
                txtAdd1.Focus()
                Return False
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Matches +91 followed by a hyphen or whitespace, then 3 digits with optional parentheses, 3
    ''' more and 4 more. Optional separators are a hyphen, dot or space. The pattern is anchored
    ''' only at the end, so the match may start anywhere. Nothing returns False.
    ''' </summary>
    Public Shared Function CheckPhoneNumber(strPhoneNumber As String) As Boolean
        Dim mobilePattern As String = "(\+91[\-\s])\(?([0-9]{3})\)?[-. ]?([0-9]{3})[-. ]?([0-9]{4})$"
        Return strPhoneNumber IsNot Nothing AndAlso Regex.IsMatch(strPhoneNumber, mobilePattern)
    End Function

    ''' <summary>
    ''' Validates the header, refuses an empty member grid, maps the page into an
    ''' InsuranceHospitalDto with one detail per repeater item, and hands it to InsertHospInsurance.
    ''' </summary>
    Protected Sub btnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.ServerClick
        Dim _InsuranceBLL As New InsuranceBLL
        Dim InsuranceHospital As New InsuranceHospitalDto
        Dim HospitalInsuranceDetail As InsuranceHospitalDetailDto
        Dim uDobDate As DateTime
        Dim udob As String

        Try
            If Not Validate() Then
                Exit Sub
            End If

            If rprtHospInsurance.Items.Count = 0 Then
                _genFun.RunScript(Me, "ShowError('Warning','Please add beneficiary & dependent details');", False)
                CType(rprtHospInsurance.Controls(rprtHospInsurance.Controls.Count - 1).Controls(0).FindControl("txtBName"), HtmlControls.HtmlInputText).Focus()
                Exit Sub
            End If

            ' hdnSlNo and hdnInsSlno are empty for a new policy and filled by RptrInsHospitalEdit
            ' when an existing one is loaded; clear() empties them again.
            InsuranceHospital.HIC_SLNO = hdnSlNo.Value
            InsuranceHospital.INSSLNO = hdnInsSlno.Value
            InsuranceHospital.INSUNIQUE = hdnActiveUniqueNo.Value
            InsuranceHospital.HIC_POLICYNO = txtInsurance.Value
            ' Names and address lines are stored in upper case. RptrInsHospitalEdit shows them in
            ' proper case when reloading.
            InsuranceHospital.HIC_BENEFICIARY = txtName.Value.ToUpper
            InsuranceHospital.HIC_ADD1 = txtAdd1.Value.ToUpper
            InsuranceHospital.HIC_ADD2 = txtAdd2.Value.ToUpper
            InsuranceHospital.HIC_ADD3 = txtAdd3.Value.ToUpper
            InsuranceHospital.HIC_ADD4 = txtAdd4.Value.ToUpper
            InsuranceHospital.HIC_PHONE = txtMobile.Value
            InsuranceHospital.HIN_PREMIUM = txtPremium.Value
            InsuranceHospital.HIN_MAXLIMIT = txtMaxLimit.Value
            InsuranceHospital.US_CODE = Session("UserCode")
            InsuranceHospital.MH_CODE = Session("HoCode")
            InsuranceHospital.HIC_CANCEL = cmdStatus.Value
            InsuranceHospital.HIC_REMARKS = txtRemarks.Value
            With rprtHospInsurance
                ' Every item is sent, including rows hidden because their delete flag is 1. Their
                ' INS_DELETE value carries that state to the data layer.
                For i As Integer = 0 To rprtHospInsurance.Items.Count - 1
                    HospitalInsuranceDetail = New InsuranceHospitalDetailDto
                    ' Each detail takes the policy key from the header hidden field, not from the
                    ' item's own hidden copy.
                    HospitalInsuranceDetail.INS_SLNO = hdnInsSlno.Value
                    HospitalInsuranceDetail.HDN_SLNO = CType(.Items(i).FindControl("hdnSlNo"), HtmlControls.HtmlInputHidden).Value
                    HospitalInsuranceDetail.PT_NO = CType(.Items(i).FindControl("lblPtNo"), Label).Text
                    HospitalInsuranceDetail.HDC_MEMBERNAME = CType(.Items(i).FindControl("lblName"), Label).Text
                    HospitalInsuranceDetail.HDC_DEPENDENT = CType(.Items(i).FindControl("hdnDependent"), HtmlControls.HtmlInputHidden).Value
                    HospitalInsuranceDetail.HDC_GENDER = CType(.Items(i).FindControl("hdnGender"), HtmlControls.HtmlInputHidden).Value
                    HospitalInsuranceDetail.RE_CODE = CType(.Items(i).FindControl("hdnRelation"), HtmlControls.HtmlInputHidden).Value
                    HospitalInsuranceDetail.HDC_CANCEL = CType(.Items(i).FindControl("hdnCancel"), HtmlControls.HtmlInputHidden).Value
                    HospitalInsuranceDetail.MH_CODE = Session("HoCode")
                    udob = CType(.Items(i).FindControl("lblDOB"), Label).Text
                    ' An empty date of birth leaves HDD_DOB at its default. An unparseable one
                    ' aborts the save before anything is sent.
                    If udob <> "" Then
                        If Not _genFun.ConvertToDate(udob, uDobDate, "dd/MM/yyyy") Then
                            _genFun.RunScript(Me, "ShowError('Warning','Error in dob')", False)
                            Exit Sub
                        Else
                            HospitalInsuranceDetail.HDD_DOB = uDobDate
                        End If
                    End If
                    HospitalInsuranceDetail.INS_DELETE = CType(.Items(i).FindControl("hdnDelete"), HtmlControls.HtmlInputHidden).Value
                    InsuranceHospital.HospInsDetails.Add(HospitalInsuranceDetail)
                Next
            End With
            If InsuranceHospital.HospInsDetails.Count > 0 Then
                ' Any non-Nothing result counts as success: the save button is disabled until the
                ' next load, the history is refreshed, and the form is reset.
                If Not IsNothing(_InsuranceBLL.InsertHospInsurance(InsuranceHospital)) Then
                    _genFun.RunScript(Me, "ShowError('Info','Successfully saved');", True)
                    btnSave1.Disabled = True
                    GetHospitalInsuranceHistory(True)
                    clear()
                Else
                    _genFun.RunScript(Me, "ShowError('Error','Something went wrong.');", True)
                End If

            End If

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl(), ex, "", "")
            ' An exception during save is logged and reported to the user with a generic error.
            _genFun.RunScript(Me, "ShowError('Error','Something went wrong.');", True)
        End Try
    End Sub

    ''' <summary>
    ''' Lists saved policies for a date range with the policy and beneficiary filters. With Flag
    ''' True the range is reset to yesterday through today and the empty-field checks are skipped;
    ''' with False both dates must be entered.
    ''' </summary>
    Public Sub GetHospitalInsuranceHistory(Optional ByVal Flag As Boolean = False)
        Dim _InsuranceBLL As New InsuranceBLL
        Dim dt As New DataTable
        Dim startDate, EndDate As DateTime
        Try
            If Not Flag Then
                If txtFromDate.Value = "" Then
                    _genFun.RunScript(Me, "ShowError('Warning','Enter from date');", False)
                    txtFromDate.Focus()
                    Exit Sub
                ElseIf txtToDate.Value = "" Then
                    _genFun.RunScript(Me, "ShowError('Warning','Enter to date');", False)
                    txtToDate.Focus()
                    Exit Sub
                End If
            Else
                txtFromDate.Value = DateTime.Now.AddDays(-1).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                txtToDate.Value = DateTime.Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
            End If
            ' Both dates must parse as dd/MM/yyyy; the first failure stops the search with a
            ' warning.
            If Not _genFun.ConvertToDate(txtFromDate.Value, startDate, "dd/MM/yyyy") Then
                _genFun.RunScript(Me, "ShowError('Warning','Error in from date');", False)
                txtFromDate.Focus()
                Exit Sub
            End If
            If Not _genFun.ConvertToDate(txtToDate.Value, EndDate, "dd/MM/yyyy") Then
                _genFun.RunScript(Me, "ShowError('Warning','Error in to date');", False)
                txtToDate.Focus()
                Exit Sub
            End If
            dt = _InsuranceBLL.GetHospInsuranceList(startDate, EndDate, txtPolicy.Value, txtBenificier.Value)
            ' An empty result binds a new table, so rows from a previous search are cleared rather
            ' than left on screen.
            If dt.Rows.Count > 0 Then
                rprtHospInsuranceHistory.DataSource = dt
                rprtHospInsuranceHistory.DataBind()
            Else
                rprtHospInsuranceHistory.DataSource = New DataTable
                rprtHospInsuranceHistory.DataBind()
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl(), ex, "", "")
        End Try
    End Sub

    Protected Sub ImgPendingSearch_ServerClick(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgPendingSearch.ServerClick
        ' A user search uses the typed dates, then switches the client view to the history list.
        GetHospitalInsuranceHistory(False)
        _genFun.RunScript(Me, "ChagePageView1();", False)
    End Sub

    Protected Sub rprtHospInsuranceHistory_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles rprtHospInsuranceHistory.ItemCommand
        Try
            Select Case e.CommandName
                ' The command argument is the policy serial passed on to RptrInsHospitalEdit.
                Case "EditRow" : RptrInsHospitalEdit(e.CommandArgument.ToString())
            End Select
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl(), ex, "", "")
        End Try
    End Sub

    Protected Sub btnClear_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.ServerClick
        clear()
    End Sub

    ''' <summary>
    ''' Returns the page to a blank new-policy state. It re-enables the header fields that a used
    ''' policy locks, empties the key hidden fields and rebinds the empty member grid.
    ''' </summary>
    Protected Sub clear()
        txtName.Disabled = False
        txtAdd1.Disabled = False
        txtAdd2.Disabled = False
        txtAdd3.Disabled = False
        txtAdd4.Disabled = False
        txtMobile.Disabled = False
        txtRemarks.Disabled = False
        txtInsurance.Disabled = False
        txtPremium.Disabled = False
        txtMaxLimit.Disabled = False
        cmdStatus.Disabled = False
        hdnSlNo.Value = ""
        hdnInsSlno.Value = ""
        hdnActiveUniqueNo.Value = ""
        txtInsurance.Value = ""
        txtAdd1.Value = ""
        txtAdd2.Value = ""
        txtAdd3.Value = ""
        txtAdd4.Value = ""
        txtMaxLimit.Value = ""
        txtInsurance.Value = ""
        txtPremium.Value = ""
        txtMobile.Value = ""
        txtRemarks.Value = ""
        txtName.Value = ""
        cmdStatus.SelectedIndex = 0
        txtDate.Value = Date.Now.ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
        ' These today values are replaced when GetHospitalInsuranceHistory(True) runs at the end
        ' and resets the range to start yesterday.
        txtFromDate.Value = Date.Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        txtToDate.Value = Date.Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        initializeRepeater()
        rptinsurancelist.DataSource = Nothing
        rptinsurancelist.DataBind()
        GetHospitalInsuranceHistory(True)
    End Sub

    ''' <summary>
    ''' Loads one stored policy into the page. The first detail row supplies the header fields, and
    ''' all rows become the member grid.
    ''' </summary>
    Public Sub RptrInsHospitalEdit(Slno As String)
        Dim _InsuranceBLL As New InsuranceBLL
        Dim dt As New DataTable
        Dim iSlNo As Integer = 0
        Dim uDobDate As DateTime
        Dim uUsedAmt As Double = 0.0
        Dim uDob As String
        Dim Row As DataRow
        Try
            dt = _InsuranceBLL.GetHospInsuranceDetailList(Slno, "")
            If dt.Rows.Count > 0 Then

                ' The first row carries the header columns; the same values repeat on each detail
                ' row.
                hdnSlNo.Value = CType(dt.Rows(0)("HIC_SLNO"), Long)
                hdnInsSlno.Value = CType(dt.Rows(0)("INS_SLNO"), String)
                hdnActiveUniqueNo.Value = CType(dt.Rows(0)("INC_INSUNIQUE"), String)
                txtDate.Value = _genFun.GetDateString(CType(dt.Rows(0)("HID_DATE"), DateTime), "dd/MM/yyyy hh:mm:ss tt")
                txtInsurance.Value = If(IsDBNull(dt.Rows(0)("HIC_POLICYNO")), "", CType(dt.Rows(0)("HIC_POLICYNO"), String))
                txtPremium.Value = If(IsDBNull(dt.Rows(0)("HIN_PREMIUM")), "", CType(dt.Rows(0)("HIN_PREMIUM"), String))
                ' A missing maximum limit is shown as 0, which Validate then refuses on save.
                txtMaxLimit.Value = If(IsDBNull(dt.Rows(0)("HIN_MAXLIMIT")), 0, CType(dt.Rows(0)("HIN_MAXLIMIT"), Long))
                cmdStatus.Value = CType(dt.Rows(0)("HIC_CANCEL"), String)
                txtName.Value = If(IsDBNull(dt.Rows(0)("HIC_BENEFICIARY")), "", StrConv(CType(dt.Rows(0)("HIC_BENEFICIARY"), String), VbStrConv.ProperCase))
                txtAdd1.Value = If(IsDBNull(dt.Rows(0)("HIC_ADD1")), "", StrConv(CType(dt.Rows(0)("HIC_ADD1"), String), VbStrConv.ProperCase))
                txtAdd2.Value = If(IsDBNull(dt.Rows(0)("HIC_ADD2")), "", StrConv(CType(dt.Rows(0)("HIC_ADD2"), String), VbStrConv.ProperCase))
                txtAdd3.Value = If(IsDBNull(dt.Rows(0)("HIC_ADD3")), "", StrConv(CType(dt.Rows(0)("HIC_ADD3"), String), VbStrConv.ProperCase))
                txtAdd4.Value = If(IsDBNull(dt.Rows(0)("HIC_ADD4")), "", StrConv(CType(dt.Rows(0)("HIC_ADD4"), String), VbStrConv.ProperCase))
                txtMobile.Value = If(IsDBNull(dt.Rows(0)("HIC_MOBILE")), "", CType(dt.Rows(0)("HIC_MOBILE"), String))
                txtRemarks.Value = If(IsDBNull(dt.Rows(0)("HIC_REMARKS")), "", CType(dt.Rows(0)("HIC_REMARKS"), String))
                ' The used amount is kept in hdnUsedAmt so GetInsurancelist can hide the selection
                ' checkboxes for a policy that has usage.
                uUsedAmt = If(IsDBNull(dt.Rows(0)("HIN_USEDAMT")), 0, CType(dt.Rows(0)("HIN_USEDAMT"), Double))

                hdnUsedAmt.Value = uUsedAmt

                ' A non-zero used amount locks every header field; zero unlocks them, so a
                ' previous policy's lock does not carry over.
                If uUsedAmt <> 0 Then
                    txtName.Disabled = True
                    txtAdd1.Disabled = True
                    txtAdd2.Disabled = True
                    txtAdd3.Disabled = True
                    txtAdd4.Disabled = True
                    txtMobile.Disabled = True
                    txtRemarks.Disabled = True
                    txtInsurance.Disabled = True
                    txtPremium.Disabled = True
                    txtMaxLimit.Disabled = True
                    cmdStatus.Disabled = True

                Else
                    txtName.Disabled = False
                    txtAdd1.Disabled = False
                    txtAdd2.Disabled = False
                    txtAdd3.Disabled = False
                    txtAdd4.Disabled = False
                    txtMobile.Disabled = False
                    txtRemarks.Disabled = False
                    txtInsurance.Disabled = False
                    txtPremium.Disabled = False
                    txtMaxLimit.Disabled = False
                    cmdStatus.Disabled = False
                End If

                ' The stored flag columns are renamed to the names that the grid template and the
                ' ItemCommand rebuilds read.
                dt.Columns("SAVE1").ColumnName = "SAVE"
                dt.Columns("DELETE1").ColumnName = "DELETE"
                ' Age arrives read-only and must be writable so it can be recomputed below.
                dt.Columns("Age").ReadOnly = False

                For Each Row In dt.Rows
                    iSlNo = iSlNo + 1
                    Row("SlNo") = iSlNo
                    ' For each self row, client script checks the footer dependent box and enables
                    ' its relation field.
                    If Row("DEPENDENT") = "N" Then
                        _genFun.RunScript(Me, "$('#rprtHospInsurance_chkDependent').prop('checked','true');", False)
                        _genFun.RunScript(Me, "$('#rprtHospInsurance_txtRelation').removeAttr('disabled');", False)
                        _genFun.RunScript(Me, "$('#rprtHospInsurance_hdnFootRelation').val('');", False)
                        _genFun.RunScript(Me, "$('#rprtHospInsurance_txtRelation').val('');", False)
                    End If
                    uDob = Row("DOB")
                    If uDob <> "" Then
                        If Not _genFun.ConvertToDate(uDob, uDobDate, "dd/MM/yyyy") Then
                            _genFun.RunScript(Me, "ShowError('Warning','Error in dob..')", False)
                            Exit Sub
                        Else
                            ' Age in whole years is the year difference minus 1 if this year's
                            ' birthday is still ahead. For example, a difference of 30 with the
                            ' birthday not yet reached gives 29.
                            Row("Age") = Date.Now.Year - uDobDate.Year - If(uDobDate.AddYears(Date.Now.Year - uDobDate.Year) > Date.Today, 1, 0)
                        End If
                    End If
                Next
                rprtHospInsurance.DataSource = dt
                rprtHospInsurance.DataBind()
            Else
                ' No detail rows gives an empty grid that still renders the footer entry row.
                rprtHospInsurance.DataSource = New DataTable
                rprtHospInsurance.DataBind()
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl(), ex, "", "")
        End Try
    End Sub

End Class
