''' <summary>Fills the page as a user does: the header, and a member in the repeater's entry row.</summary>
Public Module Entry

    ''' <summary>A policy number that no other test uses.</summary>
    Public Function NewPolicy() As String
        Return "T" & Guid.NewGuid().ToString("N").Substring(0, 12).ToUpper()
    End Function

    ''' <summary>An insurance registration of the test hospital under a new unique number, as Select Insurance picks it.</summary>
    Public Sub FillHeader(ByVal site As Site, ByVal policy As String)
        Dim unique As String = NewPolicy()
        Dim insSlNo As Object = Site.Sql("INSERT INTO INSURANCE_REG (INC_INSUNIQUE, MH_CODE, IN_CODE, PO_CODE, INS_POLICYNO, IND_PFROM, IND_PTO)" &
                                         " VALUES (@p0, 'TH1', 'TIN', 'TPO', @p1, current_date, current_date + 365) RETURNING INS_SLNO", unique, policy)
        site.SetValue("txtInsurance", policy)
        site.SetValue("hdnInsSlno", insSlNo.ToString())
        site.SetValue("hdnActiveUniqueNo", unique)
        site.SetValue("txtPremium", "100.000")
        site.SetValue("txtMaxLimit", "5000.000")
        site.SetValue("txtName", "Test Beneficiary")
        site.SetValue("txtMobile", "9876543210")
        site.SetValue("txtAdd1", "1 Test Street")
    End Sub

    Public Sub FillMember(ByVal site As Site, ByVal ptNo As String, ByVal name As String, ByVal dob As String,
                          Optional ByVal relation As String = Nothing, Optional ByVal gender As String = "M")
        site.SetValue("txtBPtNo", ptNo)
        site.SetValue("txtBName", name)
        site.SetValue("cmdGender", gender)
        site.SetValue("txtDOB", dob)
        site.SetValue("txtAge", "30")
        site.Check("chkDependent", relation IsNot Nothing)
        site.SetValue("hdnFootRelation", If(relation, ""))
        site.SetValue("txtRelation", If(relation Is Nothing, "", "Spouse"))
    End Sub

    Public Sub AddMember(ByVal site As Site, ByVal ptNo As String, ByVal name As String, ByVal dob As String, Optional ByVal relation As String = Nothing)
        FillMember(site, ptNo, name, dob, relation)
        site.ClickImage("imgFootEdit")
    End Sub

    ''' <summary>A signed-in page with a valid header and a self and a spouse in the grid.</summary>
    Public Function PageWithMembers(ByVal policy As String) As Site
        Dim site As New Site
        site.SignIn()
        FillHeader(site, policy)
        AddMember(site, "", "Self Member", "01/01/1980")
        AddMember(site, "", "Spouse Member", "02/02/1982", "TSP")
        Return site
    End Function

    Public Function Warned(ByVal site As Site, ByVal message As String) As Boolean
        Return site.Html.Contains("ShowError('Warning','" & message & "')")
    End Function

End Module
