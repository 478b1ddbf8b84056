Imports System.Globalization
Imports Xunit

''' <summary>The blood bag search block and re-screening: getBloodBagSearchInfo and UpdateReScreening through the page.</summary>
Public Class BloodBagSearchTests
    ''' <summary>
    ''' Every bag number is Token &amp; "B" plus two digits, so all of this run's bags start with
    ''' Bag, and BagNumbers cuts them back to "01" to "12".
    ''' </summary>
    Private Shared ReadOnly Bag As String = Token & "B"
    Private Shared ReadOnly Rack As String = Token & "R"

    ''' <summary>
    ''' The shared constructor runs once, before the first test of the class, so all tests read the
    ''' same rows. Only the re-screening test changes a row (bag 06), and no other test checks that
    ''' bag's screening.
    ''' </summary>
    Shared Sub New()
        Db.Execute("INSERT INTO BB_RACK (BBRC_RACKID, BBRC_RACKNAME) VALUES (@p0, @p1)", Rack, "Rack " & Token)
        Db.Execute("INSERT INTO PATIENT (PT_NO, PTC_PTNAME) VALUES (@p0, @p1)", Token & "BP", "MARY " & Token)
        ' RETURNING hands back the new BCSH_ID through ExecuteScalar. This header was processed
        ' yesterday and expires in 30 days, which is why the first expected row holds Day(-1) and
        ' Day(30).
        Dim fresh As Object = Db.Execute("INSERT INTO BB_COMPSEP_HEADER (BCSH_LOTNO, BCSH_PROCESSDATE, BCSH_EXPIRYDATE, BCSH_PROCESSEDBY) VALUES (@p0, current_date - 1, current_date + 30, 'tech') RETURNING BCSH_ID", Token & "L1")
        ' This header expired 5 days ago, so its bags 04 and 05 fall inside the Day(-10) to
        ' Day(-1) expiry range.
        Dim expired As Object = Db.Execute("INSERT INTO BB_COMPSEP_HEADER (BCSH_LOTNO, BCSH_PROCESSDATE, BCSH_EXPIRYDATE, BCSH_PROCESSEDBY) VALUES (@p0, current_date - 40, current_date - 5, 'tech') RETURNING BCSH_ID", Token & "L2")
        ' Bags 01 and 06 to 12 can be re-screened; 02 is issued, 03 not screened, 04 damaged and expired, 05 expired.
        AddBag("01", fresh, 1, "N", "S", Rack, Token & "S1", Nothing)
        ' Bag 02 is issued to the patient seeded above, so its row shows that patient's number and
        ' name.
        AddBag("02", fresh, 4, "Y", "S", Nothing, Nothing, Token & "BP")
        AddBag("03", fresh, 3, "N", "N", Nothing, Nothing, Nothing)
        AddBag("04", expired, 2, "D", "S", Nothing, Nothing, Nothing)
        AddBag("05", expired, 1, "N", "S", Nothing, Nothing, Nothing)
        ' Seven more bags bring the total to twelve, one more page than the ten-row grid holds, so
        ' page two shows 11 and 12.
        For i As Integer = 6 To 12
            AddBag(i.ToString("00"), fresh, 1, "N", "S", Nothing, Nothing, Nothing)
        Next
    End Sub

    ''' <summary>
    ''' Every bag gets group '7', volume 350 and expiry period 35, which the expected row reads as
    ''' "O+", "350" and "35". Nothing for rack, segment or patient is sent as DBNull, so those
    ''' columns are stored as NULL.
    ''' </summary>
    Private Shared Sub AddBag(ByVal number As String, ByVal header As Object, ByVal component As Integer, ByVal issued As String, ByVal screening As String, ByVal rackId As String, ByVal segment As String, ByVal patient As String)
        Db.Execute("INSERT INTO BB_COMPSEP_DETAIL (BCSD_FINALBAGNO, BCSH_ID, BCC_COMPONENTID, BCSD_BLOODGROUP, BCSD_BLOODVOLUME, BCSD_EXPIRYPERIODDAYS, " &
            "BCSD_ISSUEDSTATUS, BCSD_SCREENING, BCSD_RACKID, BCSD_SEGMENTNO, BR_PATIENTID, BCSD_REMARKS) VALUES (@p0, @p1, @p2, '7', 350, 35, @p3, @p4, @p5, @p6, @p7, 'ok')",
            Bag & number, header, component, issued, screening, If(rackId, CObj(DBNull.Value)), If(segment, CObj(DBNull.Value)), If(patient, CObj(DBNull.Value)))
    End Sub

    ''' <summary>
    ''' Uses dd/MM/yyyy, the same shape as the page's to_char output. For example, an offset of -1
    ''' on the first of a month gives the last day of the month before.
    ''' </summary>
    Private Shared Function Day(ByVal offset As Integer) As String
        Return DateTime.Today.AddDays(offset).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Fills the bag search block and presses its Search button.</summary>
    Private Shared Function Search(ByVal ParamArray fields As String()) As PageClient
        Dim page As New PageClient()
        page.Open("?SearchBy=Blood%20Bag")
        ' The fields come as name and value pairs. An odd count makes fields(i + 1) throw on the
        ' last name.
        For i As Integer = 0 To fields.Length - 1 Step 2
            page.Fields(fields(i)) = fields(i + 1)
        Next
        page.Post("btnBagSearch")
        Return page
    End Function

    Private Shared Function BagNumbers(ByVal page As PageClient) As String()
        ' Cell 1 holds the bag number, because cell 0 is the row's serial. Cutting off the length
        ' of Bag leaves the two digits.
        Return page.Rows("grdBldBag").Select(Function(row) row(1).Substring(Bag.Length)).ToArray()
    End Function

    <Fact>
    Public Sub ABagNumberFromSearchValueListsTheBags()
        Dim page As New PageClient()
        ' The query-string value is lower-cased, but the test expects the bags to be listed
        ' anyway. Only the first ten appear, because of the grid's paging.
        page.Open("?SearchBy=Blood%20Bag&SearchValue=" & Token.ToLowerInvariant())
        page.Fields("txtBloodBag") = Token
        page.Post("btnSearch")

        Assert.Equal({"01", "02", "03", "04", "05", "06", "07", "08", "09", "10"}, BagNumbers(page))
        Dim rows = page.Rows("grdBldBag")
        ' This is bag 01 with its rack, segment and lot filled in. The last three cells are empty
        ' because no patient is attached.
        Assert.Equal({"1", Bag & "01", "350", "O+", Day(30), "35", "Available", Day(-1), "tech", "Not Issued", "ok", "Fresh Frozen Plasma", "Rack " & Token, Token & "S1", Token & "L1", "Screened", "", "", ""}, rows(0))
        ' Bag 02 (component 4, status Y) reads Issued and carries the patient; bag 04 (component
        ' 2, status D, expired header) shows Expired alongside Marked As Damage.
        Assert.Equal({"Issued", "Red blood cells", Token & "BP", "MARY " & Token}, {rows(1)(9), rows(1)(11), rows(1)(16), rows(1)(17)})
        Assert.Equal({"Expired", "Marked As Damage", "Cryoprecipitate"}, {rows(3)(6), rows(3)(9), rows(3)(11)})
        Assert.Equal("Not Screened", rows(2)(15))
        ' The page signals which block is visible through show and hide calls in its startup
        ' scripts, and Shows and Hides look for those calls.
        Assert.True(page.Shows("DivBagSearchResult") AndAlso page.Hides("divBagEmpty"))
    End Sub

    <Fact>
    Public Sub EachCriterionNarrowsTheBags()
        Dim bySegment As New PageClient()
        bySegment.Open("?SearchBy=Segment%20No")
        ' The segment is typed in lower case and matches the stored S1 of bag 01 only.
        bySegment.Fields("txtSegNo") = Token.ToLowerInvariant() & "s1"
        bySegment.Post("btnSearch")
        Assert.Equal({"01"}, BagNumbers(bySegment))

        Assert.Equal({"04"}, BagNumbers(Search("txtBloodBag", Token, "cmb_Component", "CRYO")))
        Assert.Equal({"02"}, BagNumbers(Search("txtBloodBag", Token, "cmb_issueStatus", "Y")))
        Assert.Equal({"01"}, BagNumbers(Search("cmbrack", Rack)))
        ' The range from ten days ago to yesterday holds the expiry of the expired header (five
        ' days ago) and not that of the fresh one.
        Assert.Equal({"04", "05"}, BagNumbers(Search("txtBloodBag", Token, "txtFrmExpiry", Day(-10), "txtToExpiry", Day(-1))))
    End Sub

    <Fact>
    Public Sub TheSearchRulesWarnOrShowTheEmptyNote()
        ' Search() with no pairs posts an empty block.
        Assert.Contains("ShowError('Warning','Please enter any search criteria');", Search().Scripts)
        Assert.Contains("ShowError('Warning','Must enter To date ')", Search("txtFrmExpiry", Day(-10)).Scripts)
        Assert.Contains("ShowError('Warning','Must enter from date')", Search("txtToExpiry", Day(-1)).Scripts)
        Assert.Contains("ShowError('Warning','From date should be less than to date ')", Search("txtFrmExpiry", Day(1), "txtToExpiry", Day(-1)).Scripts)
        ' A from date that is no real calendar day gets the generic error instead of a date
        ' warning.
        Assert.Contains("ShowError('Error','Something Wrong Happens ');", Search("txtFrmExpiry", "31/02/2026", "txtToExpiry", Day(1)).Scripts)

        ' Token & "X" matches no bag.
        Dim none As PageClient = Search("txtBloodBag", Token & "X")
        Assert.True(none.Shows("divBagEmpty") AndAlso none.Hides("DivBagSearchResult"))
    End Sub

    <Fact>
    Public Sub PageTwoAndClear()
        Dim page As PageClient = Search("txtBloodBag", Token)
        ' Page$2 sent to the grid's event target moves it to page two. The serial in cell 0
        ' carries on from page one instead of starting again.
        page.Post("grdBldBag", "Page$2")
        Assert.Equal({"11", "12"}, page.Rows("grdBldBag").Select(Function(row) row(0)))
        Assert.Equal({"11", "12"}, BagNumbers(page))

        page.Fields("cmb_Component") = "FFP"
        page.Fields("txtSegNo") = "S1"
        page.Post("btnBagClear")
        ' Clear sets the texts to "" and both combos to "0", and it empties the grid.
        Assert.Equal({"", "0", "0", "", "", ""}, {page.Fields("txtBloodBag"), page.Fields("cmb_Component"), page.Fields("cmb_issueStatus"), page.Fields("txtFrmExpiry"), page.Fields("txtToExpiry"), page.Fields("txtSegNo")})
        Assert.Empty(page.Rows("grdBldBag"))
    End Sub

    <Fact>
    Public Sub ReScreeningSendsTheTickedBagsBack()
        Dim page As PageClient = Search("txtBloodBag", Token)
        Dim boxes = page.Document.DocumentNode.SelectNodes("//input[contains(@name,'chkReSc')]")
        ' Six boxes appear on page one, for bags 01 and 06 to 10. Bag 02 is issued, bag 03 is not
        ' screened, and bags 04 and 05 are expired, and none of them gets a box.
        Assert.Equal(6, boxes.Count)

        ' Posting with no box ticked only warns.
        page.Post("btnRescreening")
        Assert.Contains("ShowError('Warning','Please select any bag');", page.Scripts)

        page.Check("chkReSc", "grdBldBag", Bag & "06")
        page.Post("btnRescreening")
        Assert.Contains("ShowError('Info','Data updated successfully');", page.Scripts)
        ' Only the ticked bag 06 changes to R, while bag 07 from the same header keeps S.
        Assert.Equal("R", Db.Execute("SELECT BCSD_SCREENING FROM BB_COMPSEP_DETAIL WHERE BCSD_FINALBAGNO = @p0", Bag & "06"))
        Assert.Equal("S", Db.Execute("SELECT BCSD_SCREENING FROM BB_COMPSEP_DETAIL WHERE BCSD_FINALBAGNO = @p0", Bag & "07"))

        Dim again As PageClient = Search("txtBloodBag", Bag & "06")
        Assert.Equal("Sent For Re-Screening", Assert.Single(again.Rows("grdBldBag"))(15))
        ' After re-screening, the bag no longer offers a re-screening box.
        Assert.Null(again.Document.DocumentNode.SelectNodes("//input[contains(@name,'chkReSc')]"))
    End Sub
End Class
