Imports Xunit

''' <summary>Opening the page: its lists from the database and its script.</summary>
Public Class PageTests

    <Fact>
    Public Sub OpeningThePageFillsItsListsFromTheDatabase()
        Db.Execute("INSERT INTO BB_CAMP (CAMPN_ID, CAMPC_NAME, CAMPC_PLACE, CAMPD_DATE) VALUES (@p0, @p1, 'Kochi', current_date)", Token & "O", "Camp " & Token)
        Db.Execute("INSERT INTO BB_RACK (BBRC_RACKID, BBRC_RACKNAME) VALUES (@p0, @p1)", Token & "O", "Rack " & Token)
        Dim page As New PageClient()
        ' Opening with SearchBy set gives the page its first request, so it fills the blood group,
        ' camp and rack lists from the database on this load.
        page.Open("?SearchBy=Blood%20Group")

        ' The expected aliases come from one aggregated query and are split on spaces. Both sides
        ' are sorted before comparing, so only the set of options matters and not their order.
        Dim aliases As String() = CStr(Db.Execute("SELECT string_agg(BGC_ALIAS, ' ') FROM BB_BLOODGROUP")).Split(" "c)
        For Each list As String In {"DRPbloodGroups", "cmb_bloodgroup"}
            ' Skip(1) drops the prompt option at index 0, which the lines below check on its own.
            Assert.Equal(aliases.OrderBy(Function(a) a), page.Options(list).Skip(1).OrderBy(Function(a) a))
        Next
        Assert.Equal("--Select--", page.Options("DRPbloodGroups")(0))
        Assert.Equal("--Select Blood Group--", page.Options("cmb_bloodgroup")(0))
        Assert.Equal("--Select Camp--", page.Options("cmb_Camp")(0))
        ' Contains rather than Equal, because the table may hold other camps besides the one
        ' inserted here.
        Assert.Contains("Camp " & Token, page.Options("cmb_Camp").Skip(1))
        Assert.Equal("--Select Rack--", page.Options("cmbrack")(0))
        Assert.Contains("Rack " & Token, page.Options("cmbrack").Skip(1))
    End Sub

    <Fact>
    Public Sub TheScriptSlicesJoinAroundSearchByAndAQuotedSearchValue()
        Dim page As New PageClient()
        page.Open("?SearchBy=Blood%20Bag&SearchValue=O%27NEIL")

        ' The exact line endings are pinned: CRLF after ptSearch, and LF with fixed indentation
        ' between each value assignment, its closing brace and the showSearch call.
        Assert.Contains("var ptSearch = 'Blood Bag'" & vbCrLf, page.Source)
        Assert.Contains("$('#DRPbloodGroups').val('O\u0027NEIL');" & vbLf & "                }" & vbLf & "                showSearch('#AppSearch');", page.Source)
        Assert.Contains("$('#txtBloodBag').val($.trim('O\u0027NEIL').toUpperCase());", page.Source)
        Assert.Contains("$('#txtSegNo').val($.trim('O\u0027NEIL').toUpperCase());" & vbLf & "                }" & vbLf & "                showSearch('#BlodBagSearh');", page.Source)
        Assert.Contains("$('#txtDonar').val($.trim('O\u0027NEIL').toUpperCase());", page.Source)
        Assert.Contains("$('#cmb_Camp').val('O\u0027NEIL');" & vbLf & "                }" & vbLf & "                showSearch('#DivDonorCamp');", page.Source)
        ' Checking the closing tag shows the whole page rendered after the script block.
        Assert.EndsWith("</html>", page.Source.TrimEnd())
    End Sub
End Class
