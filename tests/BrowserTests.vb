Imports System.IO
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome
Imports OpenQA.Selenium.Support.UI

''' <summary>A new user in headless Chromium: registers and selects an insurance, adds a self and a dependent with the
''' page's pickers, and saves.</summary>
Public Class BrowserTests
    Implements IDisposable

    ''' <summary>
    ''' One headless Chromium per test instance, closed in Dispose.
    ''' </summary>
    Private ReadOnly driver As ChromeDriver
    Private ReadOnly wait As WebDriverWait

    ''' <summary>
    ''' A new temporary user-data-dir for each instance means no two runs share a browser profile.
    ''' </summary>
    Public Sub New()
        Dim options As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        options.AddArguments("--headless=new", "--no-sandbox", "--disable-gpu", "--disable-dev-shm-usage", "--no-first-run",
                             "--disable-background-networking", "--disable-component-update", "--disable-sync", "--window-size=1400,1000",
                             "--user-data-dir=" & Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString()))
        driver = New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), options)
        wait = New WebDriverWait(driver, TimeSpan.FromSeconds(20))
        ' Ignoring stale and intercepted-click exceptions makes wait.Until retry instead of
        ' failing while a partial postback replaces the element.
        wait.IgnoreExceptionTypes(GetType(StaleElementReferenceException), GetType(ElementClickInterceptedException))
    End Sub

    Private Function Find(ByVal css As String) As IWebElement
        Return Find(By.CssSelector(css))
    End Function

    Private Function Find(ByVal what As By) As IWebElement
        ' Returns the first matching element that is displayed and enabled. Until keeps polling
        ' while that is Nothing, up to 20 seconds, and then throws a timeout.
        Return wait.Until(Function(d) d.FindElements(what).FirstOrDefault(Function(e) e.Displayed AndAlso e.Enabled))
    End Function

    ''' <summary>Clicks an element once it can be clicked (a partial postback may be replacing it).</summary>
    Private Sub Click(ByVal css As String)
        Click(By.CssSelector(css))
    End Sub

    Private Sub Click(ByVal what As By)
        ' The click runs inside Until, so a click that throws on a replaced or covered element is
        ' simply retried.
        wait.Until(Function(d)
                       Find(what).Click()
                       Return True
                   End Function)
    End Sub

    Private Sub Type(ByVal css As String, ByVal text As String)
        Dim field As IWebElement = Find(css)
        ' Clears the field first, so the typed text replaces any existing value.
        field.Clear()
        field.SendKeys(text)
    End Sub

    Private Sub Choose(ByVal css As String, ByVal text As String)
        ' Picks the option by its text with surrounding spaces normalized, not by its value.
        Find(css).FindElement(By.XPath("option[normalize-space(.)='" & text & "']")).Click()
    End Sub

    Private Sub Message(ByVal text As String)
        ' Polls until divMessage shows exactly this text.
        wait.Until(Function(d) d.FindElement(By.Id("divMessage")).Text = text)
    End Sub

    ''' <summary>Picks a date of birth in the footer's date picker.</summary>
    Private Sub PickDateOfBirth(ByVal year As String, ByVal day As String)
        ' Opens the picker from the DOB field, chooses the year in the picker's year dropdown,
        ' then clicks the day by its data-date attribute.
        Click("[id$='_txtDOB']")
        Choose(".ui-datepicker-year", year)
        Click(".ui-datepicker-calendar a[data-date='" & day & "']")
    End Sub

    Private Sub AddMember(ByVal name As String, ByVal gender As String, ByVal year As String, ByVal rows As Integer)
        Type("[id$='_txtBName']", name)
        Choose("[id$='_cmdGender']:not([disabled])", gender)
        PickDateOfBirth(year, "15")
        ' Expected age is the difference in years, minus 1 only in January before the 15th. For
        ' example, 1985 gives 39 on 10 January 2025 and 40 on 20 March 2025.
        Assert.Equal(CStr(Date.Now.Year - CInt(year) - If(Date.Now.Month = 1 AndAlso Date.Now.Day < 15, 1, 0)), Find("[id$='_txtAge']").GetAttribute("value"))
        Click("[id$='_imgFootEdit']")
        ' Waits until the grid holds the given number of edit buttons, which shows that the add
        ' postback has completed.
        wait.Until(Function(d) d.FindElements(By.CssSelector("input[name$='$imgEdit']")).Count = rows)
    End Sub

    <Fact>
    Public Sub NewUserRegistersSelectsAddsMembersAndSaves()
        Dim policy As String = NewPolicy()
        driver.Navigate().GoToUrl(Site.BaseUrl & Site.PagePath)
        Type("#txtUserCode", "TESTER")
        Type("#txtHoCode", Site.Hospital)
        Click("#btnSignIn")

        ' Saving before any insurance is chosen must warn "Select any policy".
        Click("#btnSave1")
        Message("Select any policy")

        Click("#btnInsurance")
        ' New Insurance registers under the unique number that the dialog's list postback makes: wait for it, as a user waits for the list.
        wait.Until(Function(d) d.FindElement(By.Id("hdnRandomNo")).GetAttribute("value") <> "")
        Click("#btnNewInsurance")
        ' The registration form lives in the #Addpolicyop frame, so the commands that follow act
        ' inside it until DefaultContent.
        driver.SwitchTo().Frame(Find("#Addpolicyop"))
        ' An empty save must fail on the first check, the insurance select.
        Click("#btnSave")
        Message("Select any insurance")
        Choose("#cmdInsurance", "Test Insurer")
        Choose("#cmdPolicy", "Test Family Policy")
        Type("#txtPolicyNo", policy)
        Type("#txtValidFrom", Date.Now.ToString("dd/MM/yyyy"))
        Type("#txtValidTo", Date.Now.AddYears(1).ToString("dd/MM/yyyy"))
        Click("#btnSave")
        ' Returns to the main page, where the dialog lists the new registration for selection.
        driver.SwitchTo().DefaultContent()
        Click("#divInsuranceOpen .chk")
        ' Selection is confirmed once txtInsurance shows the registered policy number.
        wait.Until(Function(d) d.FindElement(By.Id("txtInsurance")).GetAttribute("value") = policy)

        Type("#txtPremium", "100")
        Type("#txtMaxLimit", "5000")
        Type("#txtName", "Self Person")
        Type("#txtMobile", "9876543210")
        Type("#txtAdd1", "1 Test Street")
        ' Expects the page to have reformatted the typed 100 with three decimals.
        Assert.Equal("100.000", Find("#txtPremium").GetAttribute("value"))
        AddMember("Self Person", "Male", "1985", 1)
        Click("[id$='_chkDependent']")
        Click("[id$='_txtRelation']")
        ' Picks the relation from the autocomplete list that the relation field opens.
        Click(By.XPath("//ul[contains(@class,'ui-autocomplete')]/li/div[.='Test Spouse']"))
        Assert.Equal("Test Spouse", Find("[id$='_txtRelation']").GetAttribute("value"))
        AddMember("Dependent Person", "Female", "1990", 2)

        Click("#btnSave1")
        Message("Successfully saved")
        ' Members are aggregated in HDN_SLNO order: the self with N and no relation, the dependent
        ' with Y and code TSP. The join on INSURANCE_REG by both INS_SLNO and INC_INSUNIQUE checks
        ' that the saved header points at the registration made in the frame.
        Assert.Equal("Self Person:N:,Dependent Person:Y:TSP", CStr(Site.Sql(
            "SELECT string_agg(d.HDC_MEMBERNAME || ':' || d.HDC_DEPENDENT || ':' || COALESCE(d.RE_CODE, ''), ',' ORDER BY d.HDN_SLNO)" &
            " FROM HOSP_INSURANCE h JOIN HOSP_INSURANCE_DETAIL d ON d.HIC_SLNO = h.HIC_SLNO" &
            " JOIN INSURANCE_REG r ON r.INS_SLNO = h.INS_SLNO AND r.INC_INSUNIQUE = h.INC_INSUNIQUE WHERE h.HIC_POLICYNO = @p0", policy)))
    End Sub

    ''' <summary>
    ''' Saves a screenshot and the page HTML to /tmp before quitting, so the last page state can be
    ''' inspected after each test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        driver.GetScreenshot().SaveAsFile("/tmp/shot.png")
        File.WriteAllText("/tmp/shot.html", driver.PageSource)
        driver.Quit()
    End Sub

End Class
