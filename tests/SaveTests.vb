Imports System.Globalization

Public Class SaveTests

    ''' <summary>
    ''' Builds a page with members for the policy, saves it and checks the success message, so
    ''' callers start from a stored insurance and the page the save left behind.
    ''' </summary>
    Private Shared Function Saved(ByVal policy As String) As Site
        Dim browser As Site = PageWithMembers(policy)
        browser.PostBack("btnSave")
        Assert.Contains("ShowError('Info','Successfully saved')", browser.Html)
        Return browser
    End Function

    ''' <summary>Finds the saved insurance by its policy number and opens it with the history row's Edit.</summary>
    Private Shared Sub EditSaved(ByVal browser As Site, ByVal policy As String)
        browser.SetValue("txtPolicy", policy)
        browser.ClickImage("ImgPendingSearch")
        ' Index 0 is the first listing row; the search is by a fresh policy number, so that row is
        ' the one just saved.
        browser.ClickImage("ListingimgEdit", 0)
    End Sub

    ''' <summary>
    ''' Lists the policy's members as name:dependent:relation, comma-joined in HDN_SLNO order, with
    ''' an empty relation where RE_CODE is null, e.g. "Self Member:N:,Spouse Member:Y:TSP".
    ''' </summary>
    Private Shared Function Members(ByVal policy As String) As String
        Return CStr(Site.Sql("SELECT string_agg(d.HDC_MEMBERNAME || ':' || d.HDC_DEPENDENT || ':' || COALESCE(d.RE_CODE, ''), ',' ORDER BY d.HDN_SLNO)" &
                             " FROM HOSP_INSURANCE h JOIN HOSP_INSURANCE_DETAIL d ON d.HIC_SLNO = h.HIC_SLNO WHERE h.HIC_POLICYNO = @p0", policy))
    End Function

    <Fact>
    Public Sub SaveStoresTheInsuranceWithItsMembersAndClearsTheForm()
        Dim policy As String = NewPolicy()
        Dim browser As Site = Saved(policy)
        ' The self member is saved as not dependent with no relation, and the spouse as a
        ' dependent with relation TSP.
        Assert.Equal("Self Member:N:,Spouse Member:Y:TSP", Members(policy))
        ' The name shown as "Self Member" on the form is stored in capitals as the beneficiary.
        Assert.Equal("SELF MEMBER", CStr(Site.Sql("SELECT HIC_BENEFICIARY FROM HOSP_INSURANCE WHERE HIC_POLICYNO = @p0", policy)))
        Assert.Equal(5000D, CDec(Site.Sql("SELECT HIN_MAXLIMIT FROM HOSP_INSURANCE WHERE HIC_POLICYNO = @p0", policy)))
        Assert.Contains(policy, browser.Html)
        ' After a successful save, the form is emptied and its member rows are gone, while the
        ' history still shows the policy.
        Assert.Equal("", browser.Value("txtName"))
        Assert.Equal(0, browser.Count("imgEdit"))
    End Sub

    <Fact>
    Public Sub SaveRefusesAnInvalidHeaderOrNoMember()
        Dim browser As New Site
        browser.SignIn()
        ' Each case fills a fresh header with a new policy, spoils one field and expects that
        ' field's warning, so one refused case does not carry into the next.
        Dim refused = Sub(field As String, text As String, message As String)
                          FillHeader(browser, NewPolicy())
                          browser.SetValue(field, text)
                          browser.PostBack("btnSave")
                          Assert.True(Warned(browser, message), message)
                      End Sub
        refused("txtInsurance", "", "Select any policy")
        refused("txtPremium", "", "Premium amount cannot be blank")
        refused("txtPremium", "0.00", "Premium amount cannot be zero")
        refused("txtMaxLimit", "", "Maximum limit cannot be blank")
        refused("txtMaxLimit", "0", "Maximum limit cannot be zero")
        refused("txtMaxLimit", "50", "Maxlimit should be greater that premium amount.")
        refused("txtName", "", "Enter beneficiary name.")
        refused("txtMobile", "98765", "Please enter a valid mobile number")
        refused("txtAdd1", "", "Enter beneficiary address ")
        ' Only the remarks are blanked here, and the expected warning is the one for a form that
        ' has no members.
        refused("txtRemarks", "", "Please add beneficiary & dependent details")

        Dim failed As Site = PageWithMembers(NewPolicy())
        ' A non-numeric premium gets no specific warning; the save fails and the page shows the
        ' generic error instead.
        failed.SetValue("txtPremium", "abc")
        failed.PostBack("btnSave")
        Assert.Contains("ShowError('Error','Something went wrong.')", failed.Html)
    End Sub

    <Fact>
    Public Sub EditLoadsASavedInsuranceAndSavesItsChanges()
        Dim policy As String = NewPolicy()
        Dim browser As Site = PageWithMembers(policy)
        ' Row 1 is the second member, the spouse, going by the saved order.
        browser.ClickImage("imgEdit", 1)
        ' The date of birth is one day short of thirty years ago: if today is 10/05/2026, it is
        ' 11/05/1996, so the age shown is 29.
        browser.SetValue("txtDOB", Date.Today.AddYears(-30).AddDays(1).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture))
        ' The footer's edit puts the changed member back into the list before the save.
        browser.ClickImage("imgFootEdit")
        browser.PostBack("btnSave")
        EditSaved(browser, policy)
        Assert.Equal("Self Member", browser.Value("txtName"))
        Assert.Equal("9876543210", browser.Value("txtMobile"))
        Assert.Equal(2, browser.Count("imgEdit"))
        ' The spouse turns 30 tomorrow.
        Assert.Matches("lblAge[^>]*>29<", browser.Html)

        ' Row 0 is the beneficiary, and removing it is refused.
        browser.ClickImage("imgDelete", 0)
        Assert.True(Warned(browser, "Cannot remove the benificary"))
        AddMember(browser, "TP2", "Child Member", "03/03/2010", "TSP")
        ' After the child is added, row 1 is still the spouse, so deleting it leaves the self and
        ' the child.
        browser.ClickImage("imgDelete", 1)
        Assert.Equal(2, browser.Count("imgEdit"))
        Assert.DoesNotContain("Spouse Member", browser.Html)
        browser.ClickImage("imgEdit", 1)
        Assert.Equal("Child Member", browser.Value("txtBName"))
        ' The saved list below still holds the child, so the footer's delete after loading a row
        ' leaves that row in the list.
        browser.ClickImage("imgFootDelete")
        browser.SetValue("txtRemarks", "Changed")
        browser.PostBack("btnSave")
        Assert.Contains("ShowError('Info','Successfully saved')", browser.Html)
        Assert.Equal("Self Member:N:,Child Member:Y:TSP", Members(policy))
        Assert.Equal("Changed", CStr(Site.Sql("SELECT HIC_REMARKS FROM HOSP_INSURANCE WHERE HIC_POLICYNO = @p0", policy)))
    End Sub

    <Fact>
    Public Sub AUsedAmountLocksTheHeaderAndTheMembersWithAPatientNumber()
        Dim policy As String = NewPolicy()
        Dim browser As Site = PageWithMembers(policy)
        AddMember(browser, "TP1", "Patient Member", "04/04/1990", "TSP")
        browser.PostBack("btnSave")
        ' The used amount is set directly in the database, since the form is not used to record
        ' it.
        Site.Sql("UPDATE HOSP_INSURANCE SET HIN_USEDAMT = 10 WHERE HIC_POLICYNO = @p0", policy)
        EditSaved(browser, policy)
        Assert.Contains("Self Member", browser.Html)
        ' Site does not collect disabled inputs, so txtName missing from Fields means the header
        ' name is locked.
        Assert.DoesNotContain("txtName", String.Join(",", browser.Fields.Keys))
        ' Row 2 is the member added with patient number TP1, and deleting it is refused once an
        ' amount is used.
        browser.ClickImage("imgDelete", 2)
        Assert.True(Warned(browser, "Cannot delete."))
        Assert.Equal(3, browser.Count("imgEdit"))
        browser.ClickImage("imgEdit", 2)
        Assert.Contains("$('#rprtHospInsurance_txtBName').attr('disabled', true);", browser.Html)
        ' Row 1, the spouse, has no patient number, so its name stays editable.
        browser.ClickImage("imgEdit", 1)
        Assert.DoesNotContain("$('#rprtHospInsurance_txtBName').attr('disabled', true);", browser.Html)
    End Sub

    <Fact>
    Public Sub SearchFiltersByDatePolicyAndBeneficiaryAndWarnsOfBadDates()
        Dim policy As String = NewPolicy()
        Dim browser As Site = Saved(policy)
        Dim today As String = Date.Now.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
        Dim search = Sub(fromDate As String, toDate As String, policyNo As String, beneficiary As String)
                         browser.SetValue("txtFromDate", fromDate)
                         browser.SetValue("txtToDate", toDate)
                         browser.SetValue("txtPolicy", policyNo)
                         browser.SetValue("txtBenificier", beneficiary)
                         browser.ClickImage("ImgPendingSearch")
                     End Sub
        ' A lowercase part of the name finds "SELF MEMBER", so the beneficiary filter is expected
        ' to match by case-insensitive part.
        search(today, today, policy, "self mem")
        Assert.Equal(1, browser.Count("ListingimgEdit"))
        search(today, today, policy, "nobody")
        Assert.Equal(0, browser.Count("ListingimgEdit"))
        ' A range in 2000 excludes today's save, even with the right policy number.
        search("01/01/2000", "02/01/2000", policy, "")
        Assert.Equal(0, browser.Count("ListingimgEdit"))
        search("", today, "", "")
        Assert.True(Warned(browser, "Enter from date"))
        search(today, "", "", "")
        Assert.True(Warned(browser, "Enter to date"))
        ' Only dd/MM/yyyy is accepted; both the ISO form and day 32 are refused.
        search("2000-01-01", today, "", "")
        Assert.True(Warned(browser, "Error in from date"))
        search(today, "32/01/2000", "", "")
        Assert.True(Warned(browser, "Error in to date"))
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheFormAndShowsTodaysHistory()
        Dim browser As Site = PageWithMembers(NewPolicy())
        browser.PostBack("btnClear")
        Assert.Equal("", browser.Value("txtName"))
        Assert.Equal("", browser.Value("txtInsurance"))
        Assert.Equal(0, browser.Count("imgEdit"))
        ' Clear puts the from date back to its default of yesterday.
        Assert.Equal(Date.Now.AddDays(-1).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture), browser.Value("txtFromDate"))
    End Sub

End Class
