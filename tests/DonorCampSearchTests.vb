Imports System.Globalization
Imports Xunit

''' <summary>The donor/camp search block and SMS reminders: getDonarCampSearchInfo and CheckAndSendSMSOnRemindDonors through the page.</summary>
Public Class DonorCampSearchTests
    ''' <summary>
    ''' Each donor's mobile is this random six-digit prefix plus its two-digit index, so
    ''' Queued("01") reads only donor 01's outbox rows.
    ''' </summary>
    Private Shared ReadOnly Mobile As String = New Random().Next(100000, 999999).ToString(CultureInfo.InvariantCulture)

    Shared Sub New()
        Db.Execute("INSERT INTO BB_CAMP (CAMPN_ID, CAMPC_NAME, CAMPC_PLACE, CAMPD_DATE) VALUES (@p0, @p1, @p2, current_date - 3)", Token & "C", "Camp C " & Token, "Place " & Token)
        Db.Execute("INSERT INTO BB_CAMP (CAMPN_ID, CAMPC_NAME, CAMPC_PLACE, CAMPD_DATE) VALUES (@p0, @p1, @p2, current_date)", Token & "D", "Camp D " & Token, "Hill " & Token)
        ' Twelve donors of group B+ (code 3) at camp C, the first of whom has bled twice, and one of group O- at camp D.
        For i As Integer = 1 To 13
            ' Donors 1 to 12 are named "DONOR <Token> NN" with group "3" at camp C. Donor 13 is
            ' "OTHER <Token>" with group "8" at camp D.
            Db.Execute("INSERT INTO BB_DONOR (DNC_NAME, DNC_GROUP, DNC_MOBILE, DNC_ADDRESS, DNC_SEX, DND_DOB, DNN_WEIGHT, DNC_NATION, DNC_MARRIED, DNC_DONORTYPE, CAMPN_ID) " &
                "VALUES (@p0, @p1, @p2, 'Hill Road', 'F', '1990-01-15', 60.5, 'Indian', 'Yes', 'Voluntary', @p3)",
                If(i < 13, "DONOR " & Token & " " & i.ToString("00"), "OTHER " & Token), If(i < 13, "3", "8"), Mobile & i.ToString("00"), Token & If(i < 13, "C", "D"))
        Next
        ' generate_series(1, 2) gives donor 01 two bleedings, one and two days ago, so that
        ' donor's COUNT is "2" and every other donor's is "0".
        Db.Execute("INSERT INTO BB_BLEEDING (DNN_ID, BBD_DATE) SELECT DNN_ID, current_date - g FROM BB_DONOR, generate_series(1, 2) g WHERE DNC_NAME = @p0", "DONOR " & Token & " 01")
    End Sub

    Private Shared Function Search(ByVal searchBy As String, ByVal ParamArray fields As String()) As PageClient
        Dim page As New PageClient()
        page.Open("?SearchBy=" & searchBy)
        For i As Integer = 0 To fields.Length - 1 Step 2
            page.Fields(fields(i)) = fields(i + 1)
        Next
        ' The Donor and Camp modes use btnSearch. Any other mode, here "Blood%20Bag", uses the
        ' donor/camp block's own btnSearchDonCamp.
        page.Post(If(searchBy = "Donor" OrElse searchBy = "Camp", "btnSearch", "btnSearchDonCamp"))
        Return page
    End Function

    Private Shared Function Names(ByVal page As PageClient) As String()
        ' Removing Token turns "DONOR <Token> 01" into "DONOR  01", with two inner spaces that
        ' Trim does not touch, which is the form the expected names use.
        Return page.Rows("grdDonarCamp").Select(Function(row) row(1).Replace(Token, "").Trim()).ToArray()
    End Function

    Private Shared Function Queued(ByVal number As String) As String
        ' string_agg joins each queued text with its SMSC_SENT value. It is NULL when the number
        ' has no rows, and Convert.ToString turns that DBNull into "".
        Return Convert.ToString(Db.Execute("SELECT string_agg(SMSC_TEXT || '/' || SMSC_SENT, ',') FROM SMS_OUTBOX WHERE SMSC_MOBILE = @p0", Mobile & number))
    End Function

    <Fact>
    Public Sub PartOfADonorNameInAnyCaseListsTheDonors()
        ' "Donor" in mixed case with a lower-cased token is expected to match the upper-case
        ' stored names.
        Dim page As PageClient = Search("Donor", "txtDonar", "Donor " & Token.ToLowerInvariant())

        Assert.Equal(Enumerable.Range(1, 10).Select(Function(i) "DONOR  " & i.ToString("00")), Names(page))
        Dim born As New Date(1990, 1, 15)
        ' Counts whole years and takes one off before this year's birthday, the same result as
        ' date_part('year', age(...)).
        Dim age As Integer = Date.Today.Year - born.Year - If(Date.Today < born.AddYears(Date.Today.Year - born.Year), 1, 0)
        Assert.Equal({"1", "DONOR " & Token & " 01", "B+", "2", Mobile & "01", "Hill Road", "F", age.ToString(), "60.5", "15/01/1990", "Indian", "Yes", "Voluntary",
            "Camp C " & Token, Date.Today.AddDays(-3).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture), "Place " & Token, ""}, page.Rows("grdDonarCamp")(0))
        Assert.Equal("0", page.Rows("grdDonarCamp")(1)(3))
        Assert.True(page.Shows("divDonarCamp") AndAlso page.Hides("divEmptyDonarCamp"))
    End Sub

    <Fact>
    Public Sub EachCriterionNarrowsTheDonors()
        Assert.Equal({"OTHER"}, Names(Search("Camp", "cmb_Camp", Token & "D")))
        ' The name token alone matches all thirteen donors, and group "8" narrows them to donor
        ' 13.
        Assert.Equal({"OTHER"}, Names(Search("Blood%20Bag", "txtDonar", Token, "cmb_bloodgroup", "8")))
        ' The lower-cased place matches camp C's place. Its twelve donors fill the ten-row first
        ' page.
        Assert.Equal(10, Names(Search("Blood%20Bag", "txtCampPlace", "place " & Token.ToLowerInvariant())).Count(Function(name) name.StartsWith("DONOR")))
        Assert.Equal({"OTHER"}, Names(Search("Blood%20Bag", "txtMobileSearch", Mobile & "13")))
    End Sub

    <Fact>
    Public Sub NoCriterionWarnsAndNoMatchShowsTheEmptyNote()
        Assert.Contains("ShowError('Warning','Please enter any search criteria');", Search("Donor").Scripts)
        Dim none As PageClient = Search("Donor", "txtDonar", Token & "X")
        Assert.True(none.Shows("divEmptyDonarCamp") AndAlso none.Hides("divDonarCamp"))
    End Sub

    <Fact>
    Public Sub PageTwoKeepsTheSmsBoxOpenAndClearEmptiesTheInputs()
        Dim page As PageClient = Search("Donor", "txtDonar", Token)
        ' The SMS box is ticked before paging, so the test can check that it stays shown on page
        ' two.
        page.Check("Chk_VisibleSmSDet")
        page.Post("grdDonarCamp", "Page$2")
        Assert.Equal({"11", "12", "13"}, page.Rows("grdDonarCamp").Select(Function(row) row(0)))
        Assert.True(page.Shows("divSMS"))

        page.Fields("cmb_bloodgroup") = "3"
        page.Fields("txtCampPlace") = "Hill"
        page.Fields("txt_SMSContent") = "Hello"
        ' Clear sets the texts to "", puts each combo back on its first option, and unticks the
        ' SMS box. ReadFields then drops that box from Fields.
        page.Post("btnClearDonCamp")
        Assert.Equal({"", "--Select Camp--", "--Select Blood Group--", "", ""}, {page.Fields("txtDonar"), page.Fields("cmb_Camp"), page.Fields("cmb_bloodgroup"), page.Fields("txtCampPlace"), page.Fields("txt_SMSContent")})
        Assert.False(page.Fields.ContainsKey("Chk_VisibleSmSDet"))
    End Sub

    <Fact>
    Public Sub RemindersAreQueuedForTheTickedDonors()
        Dim page As PageClient = Search("Donor", "txtDonar", "DONOR " & Token)
        ' An empty text is checked first, and only after that a missing donor tick.
        SendSms(page, "")
        Assert.Contains("ShowError('Warning','Please enter any SMS text');", page.Scripts)
        SendSms(page, "please donate")
        Assert.Contains("ShowError('Warning','Please select any donor');", page.Scripts)

        page.Check("chk_SendSms", "grdDonarCamp", "DONOR " & Token & " 01")
        page.Check("chk_SendSms", "grdDonarCamp", "DONOR " & Token & " 02")
        SendSms(page, "please donate on sunday")
        Assert.Contains("ShowError('Info','SMS added');", page.Scripts)
        ' The text comes back upper-cased, and each queued row's sent flag is N.
        Assert.Equal("PLEASE DONATE ON SUNDAY/N", Queued("01"))
        Assert.Equal("PLEASE DONATE ON SUNDAY/N", Queued("02"))
        ' Donor 03 was not ticked, so no row is queued for it.
        Assert.Equal("", Queued("03"))

        ' A text longer than the outbox takes: the database refuses and nothing is queued.
        page.Check("chk_SendSms", "grdDonarCamp", "DONOR " & Token & " 03")
        page.Check("chk_SendSms", "grdDonarCamp", "DONOR " & Token & " 04")
        ' 501 characters are more than the outbox column takes. The batch fails, so nothing is
        ' queued, not even for donor 03, which comes first.
        SendSms(page, New String("x"c, 501))
        Assert.Contains("ShowError('Error','Something Wrong Happens ');", page.Scripts)
        Assert.Equal("", Queued("03"))
    End Sub

    ''' <summary>Writes the text and clicks the SMS image button, which posts its click's coordinates.</summary>
    Private Shared Sub SendSms(ByVal page As PageClient, ByVal text As String)
        page.Fields("txt_SMSContent") = text
        ' An image button posts the point clicked as name.x and name.y. Post("") sends an empty
        ' event target, leaving those two fields to mark the click.
        page.Fields("btnSendSMS.x") = "4"
        page.Fields("btnSendSMS.y") = "4"
        page.Post("")
    End Sub
End Class
