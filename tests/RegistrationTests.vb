''' <summary>
''' Follows a registration from the main page into its frame and back. The selector postback should
''' reveal the new-insurance button, the page's hdnRandomNo becomes the frame's UniqueNo, and the
''' frame shares the browser's cookies. A save without an insurance is refused and writes no
''' INSURANCE_REG row under that number. After a full save, the main page rebinds its grid for that
''' number.
''' </summary>
Public Class RegistrationTests

    <Fact>
    Public Sub ARegistrationUnderTheEntrysNumberIsListedForIt()
        Dim browser As New Site
        browser.SignIn()
        browser.PostBack("btnInsuranceSelector")
        Assert.Contains("$('#btnNewInsurance').css('visibility','visible');", browser.Html)
        Dim unique As String = browser.Value("hdnRandomNo")
        Dim policy As String = NewPolicy()

        ' The frame reuses the browser's HttpClient, so it is in the same signed-in session.
        Dim frame As New Site(browser)
        frame.Open("/Insurance/AddInsuranceRegistration.aspx?UniqueNo=" & unique)
        frame.SetValue("txtPolicyNo", policy)
        frame.SetValue("txtValidFrom", "01/01/2026")
        frame.SetValue("txtValidTo", "31/12/2026")
        frame.PostBack("btnSave")
        Assert.True(Warned(frame, "Select any insurance"))
        Assert.Equal(0L, CLng(Site.Sql("SELECT count(*) FROM INSURANCE_REG WHERE INC_INSUNIQUE = @p0", unique)))
        frame.SetValue("cmdInsurance", "TIN")
        frame.SetValue("cmdPolicy", "TPO")
        frame.PostBack("btnSave")
        Assert.Contains("parent.InsuranceRegistered('" & unique & "');", frame.Html)

        ' Site runs no scripts, so the callback the frame emits is not executed; the test sets the
        ' active number and raises the rebind itself.
        browser.SetValue("hdnActiveUniqueNo", unique)
        browser.PostBack("btbindinsurancegrid")
        Assert.Contains(policy, browser.Html)
        Assert.Contains("Test Family Policy", browser.Html)
        Assert.Contains("$('#divInsuranceOpen').dialog('open');", browser.Html)
    End Sub

End Class
