''' <summary>
''' Exercises the member grid of the Hospital Insurance page through the Site client and Entry's
''' helpers, with no browser. Each test starts from its own signed-in Site and its own policy
''' number, and PageWithMembers gives the edit and delete tests a self and a spouse to work on. Row
''' counts come from counting the rows' imgEdit or imgDelete controls, and a refusal is detected by
''' Warned finding the ShowError call in the returned HTML. In the refusal test the order of steps
''' matters: a member added before the header is filled must warn about the policy, and each later
''' invalid entry must leave the grid empty.
''' </summary>
Public Class MemberRowTests

    <Fact>
    Public Sub AddRowAddsASelfAndADependentWithTheirAge()
        Dim browser As Site = PageWithMembers(NewPolicy())
        ' ">30<" is the age that FillMember always sends.
        Assert.Equal(2, browser.Count("imgEdit"))
        Assert.Contains("Self Member", browser.Html)
        Assert.Contains("Spouse Member", browser.Html)
        Assert.Contains(">Dependent<", browser.Html)
        Assert.Contains(">Spouse<", browser.Html)
        Assert.Contains(">30<", browser.Html)
        Assert.Equal("Self Member", browser.Value("txtName"))
    End Sub

    <Fact>
    Public Sub AddRowRefusesEachInvalidEntry()
        Dim browser As New Site
        browser.SignIn()
        AddMember(browser, "", "Self Member", "01/01/1980")
        Assert.True(Warned(browser, "Select any policy"))
        FillHeader(browser, NewPolicy())
        ' Each refusal must show its warning and leave the grid with no rows.
        Dim refused = Sub(ptNo As String, name As String, dob As String, relation As String, message As String)
                          AddMember(browser, ptNo, name, dob, relation)
                          Assert.True(Warned(browser, message), message)
                          Assert.Equal(0, browser.Count("imgEdit"))
                      End Sub
        refused("NOSUCH", "Self Member", "01/01/1980", Nothing, "Enter valid patient no.")
        refused("", "", "01/01/1980", Nothing, "Name cannot be empty.")
        refused("", "Self Member", "", Nothing, "Date of Birth cannot be empty.")
        refused("", "Self Member", "31/02/1980", Nothing, "Error in date of birth.")
        refused("", "Self Member", Date.Now.AddDays(2).ToString("dd/MM/yyyy"), Nothing, "Date of Birth should not be future date.")
        ' A checked dependent with an empty relation code.
        refused("", "Spouse Member", "01/01/1980", "", "Relation should be select.")
        ' A valid dependent is refused while the grid has no self.
        refused("", "Spouse Member", "01/01/1980", "TSP", "Add self")
        FillMember(browser, "", "Self Member", "01/01/1980")
        ' "0" is the gender value that ClearTxtEmptiesTheEntryRow shows for an emptied entry row.
        browser.SetValue("cmdGender", "0")
        browser.ClickImage("imgFootEdit")
        Assert.True(Warned(browser, "Select any gender."))

        AddMember(browser, "TP1", "Self Member", "01/01/1980")
        Assert.Equal(1, browser.Count("imgEdit"))
        AddMember(browser, "", "Second Self", "01/01/1981")
        Assert.True(Warned(browser, "Already self added."))
        ' The same patient number is refused even under another name and as a dependent.
        AddMember(browser, "TP1", "Spouse Member", "01/01/1981", "TSP")
        Assert.True(Warned(browser, "Already added patient"))
        Assert.Equal(1, browser.Count("imgEdit"))
    End Sub

    <Fact>
    Public Sub EditItemLoadsTheRowAndAddRowWritesItBack()
        Dim browser As Site = PageWithMembers(NewPolicy())
        ' Index 1 is the second row, while hdnFootRowNum holds the one-based number "2".
        browser.ClickImage("imgEdit", 1)
        Assert.Equal("Spouse Member", browser.Value("txtBName"))
        Assert.Equal("02/02/1982", browser.Value("txtDOB"))
        Assert.Equal("2", browser.Value("hdnFootRowNum"))
        browser.SetValue("txtBName", "Spouse Renamed")
        browser.ClickImage("imgFootEdit")
        Assert.Equal(2, browser.Count("imgEdit"))
        Assert.Contains("Spouse Renamed", browser.Html)
        Assert.DoesNotContain("Spouse Member", browser.Html)
        Assert.Contains(">Dependent<", browser.Html)
    End Sub

    <Fact>
    Public Sub DeleteRowDropsAnUnsavedMember()
        Dim browser As Site = PageWithMembers(NewPolicy())
        browser.ClickImage("imgDelete", 1)
        Assert.Equal(1, browser.Count("imgDelete"))
        Assert.DoesNotContain("Spouse Member", browser.Html)
    End Sub

    <Fact>
    Public Sub ClearTxtEmptiesTheEntryRow()
        Dim browser As New Site
        browser.SignIn()
        FillMember(browser, "TP1", "Typed Name", "01/01/1980")
        ' imgFootDelete empties the entry row's fields and resets the gender select to "0".
        browser.ClickImage("imgFootDelete")
        Assert.Equal("", browser.Value("txtBName"))
        Assert.Equal("", browser.Value("txtBPtNo"))
        Assert.Equal("", browser.Value("txtDOB"))
        Assert.Equal("0", browser.Value("cmdGender"))
    End Sub

End Class
