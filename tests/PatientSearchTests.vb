Imports Xunit

''' <summary>The patient search block: PatientNumberConvert and getPatinetSearchInfo through the page.</summary>
Public Class PatientSearchTests
    ''' <summary>
    ''' Every PT_NO starts with this prefix, so searches by ID or name match only rows inserted for
    ''' this run.
    ''' </summary>
    Private Shared ReadOnly Prefix As String = Token & "P"

    ''' <summary>
    ''' The shared constructor runs once, so all tests in the class share these thirteen rows and
    ''' must not change them.
    ''' </summary>
    Shared Sub New()
        ' Twelve patients of group O+ (code 7), named in capitals as the hospital stores them, and one of group A-.
        For i As Integer = 1 To 12
            ' The "00" padding gives IDs and names ending 01 to 12. The date 1980-05-04 comes back
            ' in the grid as 04/05/1980, day first.
            Db.Execute("INSERT INTO PATIENT (PT_NO, PTC_SALUTATION, PTC_PTNAME, PTD_DOB, PTC_SEX, PTC_ADDRESS, PTC_PRPHONE, PTC_MOBILE, PTC_BLOODGROUP) " &
                "VALUES (@p0, 'Mr', @p1, '1980-05-04', 'Male', '12 Beach Road', '0484 2400', '98470', '7')", Prefix & i.ToString("00"), "JOHN " & Token & " " & i.ToString("00"))
        Next
        ' Group code '2' is the one the grid shows as A-.
        Db.Execute("INSERT INTO PATIENT (PT_NO, PTC_PTNAME, PTC_BLOODGROUP) VALUES (@p0, @p1, '2')", Prefix & "A", "ANNA " & Token)
    End Sub

    ''' <summary>
    ''' Opens the page for one search mode, sets that mode's input and posts btnSearch.
    ''' EscapeDataString turns "Patient ID" into Patient%20ID.
    ''' </summary>
    Private Shared Function Search(ByVal searchBy As String, ByVal field As String, ByVal value As String, Optional ByVal async As Boolean = False) As PageClient
        Dim page As New PageClient()
        page.Open("?SearchBy=" & Uri.EscapeDataString(searchBy))
        page.Fields(field) = value
        page.Post("btnSearch", async:=async)
        Return page
    End Function

    <Fact>
    Public Sub APatientIdTypedInLowerCaseFindsThePatient()
        ' The value is padded and lowercased to show that the search trims and ignores case.
        Dim page As PageClient = Search("Patient ID", "txtSearchPatientID", " " & Prefix.ToLowerInvariant() & "03 ")

        Dim row As String() = Assert.Single(page.Rows("grdPatients"))
        ' Column 0 is the row number and column 9 shows code 7 as O+.
        Assert.Equal({"1", Prefix & "03", "Mr", "JOHN " & Token & " 03", "04/05/1980", "Male", "12 Beach Road", "0484 2400", "98470", "O+"}, row)
        ' The page writes the trimmed, uppercased ID back into the box.
        Assert.Equal(Prefix & "03", page.Fields("txtSearchPatientID"))
        Assert.True(page.Shows("SearchListDiv") AndAlso page.Hides("infodiv"))
    End Sub

    <Fact>
    Public Sub PartOfANameAndABloodGroupFindTheirPatients()
        Dim byName As PageClient = Search("Patient Name", "txtSearchName", "anna " & Token.ToLowerInvariant())
        Assert.Equal(Prefix & "A", Assert.Single(byName.Rows("grdPatients"))(1))

        Dim byGroup As PageClient = Search("Blood Group", "DRPbloodGroups", "2")
        Assert.NotEmpty(byGroup.Rows("grdPatients"))
        Assert.All(byGroup.Rows("grdPatients"), Sub(row) Assert.Equal("A-", row(9)))
        Assert.True(byGroup.Shows("SearchListDiv"))
    End Sub

    <Fact>
    Public Sub NoCriterionWarnsAndNoMatchShowsInfodiv()
        ' Input of only spaces counts as no criterion.
        Dim none As PageClient = Search("Patient ID", "txtSearchPatientID", "  ")
        Assert.Contains("ShowError('Warning','Please enter any search criteria');", none.Scripts)

        ' An async postback, as the browser makes it: both registered scripts come back.
        Dim noMatch As PageClient = Search("Patient ID", "txtSearchPatientID", Prefix & "99", async:=True)
        Assert.True(noMatch.Shows("infodiv") AndAlso noMatch.Hides("SearchListDiv"))
        Assert.Empty(noMatch.Rows("grdPatients"))
    End Sub

    <Fact>
    Public Sub PageTwoListsThePatientsNumberedFromEleven()
        Dim page As PageClient = Search("Patient Name", "txtSearchName", "john " & Token)
        ' Twelve names match, but the first page holds only ten rows.
        Assert.Equal(10, page.Rows("grdPatients").Count)

        ' A postback with the grid as event target and "Page$2" as its argument moves the grid to
        ' its second page.
        page.Post("grdPatients", "Page$2")

        Dim rows = page.Rows("grdPatients")
        ' Numbering continues from the first page, so rows 11 and 12 follow the ten already shown.
        Assert.Equal({"11", "12"}, rows.Select(Function(row) row(0)))
        Assert.Equal({Prefix & "11", Prefix & "12"}, rows.Select(Function(row) row(1)))
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheInputsAndTheGrid()
        Dim page As PageClient = Search("Patient ID", "txtSearchPatientID", Prefix & "01")
        ' Filling the other inputs as well checks that Clear resets every one of them, not just
        ' the one searched.
        page.Fields("txtSearchName") = "JOHN"
        page.Fields("DRPbloodGroups") = "7"

        page.Post("btnClear")

        Assert.Equal("", page.Fields("txtSearchPatientID"))
        Assert.Equal("", page.Fields("txtSearchName"))
        ' The dropdown returns to its prompt option rather than an empty value.
        Assert.Equal("--Select--", page.Fields("DRPbloodGroups"))
        Assert.Empty(page.Rows("grdPatients"))
    End Sub
End Class
