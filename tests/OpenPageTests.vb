Imports System.Globalization

Public Class OpenPageTests

    <Fact>
    Public Sub SignedInUserSeesNowAndTheHistoryOfYesterdayAndToday()
        ' Mod binds tighter than &, so the policy is "OPEN" followed by the last eight digits of
        ' the tick count: ticks ending in 12345678 give "OPEN12345678", which keeps reruns against
        ' the same database from usually repeating a number.
        Dim policy As String = "OPEN" & Date.Now.Ticks Mod 100000000
        ' The row goes straight into the table under hospital TH1, the one SignIn uses, so it
        ' should appear in the page's history without passing through the form.
        Site.Sql("INSERT INTO HOSP_INSURANCE (MH_CODE, HIC_POLICYNO, HIC_BENEFICIARY, HIN_PREMIUM, HIN_MAXLIMIT) VALUES ('TH1', @p0, 'HISTORY ONE', 10, 100)", policy)
        Dim browser As New Site
        browser.SignIn()
        Assert.Equal(Site.PagePath, browser.Url.AbsolutePath)
        ' StartsWith, so txtDate may carry more after today's date.
        Assert.StartsWith(Date.Now.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture), browser.Value("txtDate"))
        ' The from date defaults to yesterday, which puts today's inserted row inside the history
        ' range.
        Assert.Equal(Date.Now.AddDays(-1).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture), browser.Value("txtFromDate"))
        Assert.Equal("3", browser.Value("hdnHocDecimal"))
        Assert.Contains(policy, browser.Html)
        ' The beneficiary is stored in capitals but the page is expected to list it in title case.
        Assert.Contains("History One", browser.Html)
        Assert.Equal(0, browser.Count("imgEdit"))
        ' No member rows are listed yet, so the only edit image is the footer's.
        Assert.Equal(1, browser.Count("imgFootEdit"))
    End Sub

    <Fact>
    Public Sub WithoutSignInTheRequestGoesToTheSignInPage()
        Dim browser As New Site
        browser.Open(Site.PagePath)
        ' Site follows the redirect, so Url is the final sign-in page, and it carries the page to
        ' return to.
        Assert.Equal("/stubs/Login.aspx", browser.Url.AbsolutePath)
        Assert.Contains("ReturnUrl=", browser.Url.Query)
    End Sub

End Class
