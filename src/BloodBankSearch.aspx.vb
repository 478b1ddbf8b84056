Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core

Partial Class BloodBank_BloodBankSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Single helper instance shared by every handler on this page for client-script injection,
    ''' error logging and date parsing; it is created once per page instance, so once per request.
    ''' </summary>
    Dim _gen As New GenFunction

    ''' <summary>
    ''' Initialization runs only on the first request. On postbacks the control values come back
    ''' from the posted form and view state, so resetting them here would wipe the user's criteria
    ''' and grid selections. loadBloodGroups must run before SelectedIndex is set to 0, because
    ''' index 0 is the placeholder item it inserts.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Page.IsPostBack = False Then
            loadBloodGroups()
            cmb_Component.SelectedIndex = 0
            cmb_bloodgroup.SelectedIndex = 0
            txtFrmExpiry.Value = ""
            Chk_VisibleSmSDet.Checked = False
            txtToExpiry.Value = ""
        End If
    End Sub

    ''' <summary>
    ''' Fills four dropdowns from three business-layer calls. The patient and donor blood-group
    ''' lists share one sorted view. The camp and rack lists are scoped to the session's HoCode.
    ''' Each list gets a placeholder at index 0 after DataBind, since DataBind rebuilds the item
    ''' list. The search methods treat index 0 as "no filter".
    ''' </summary>
    Public Sub loadBloodGroups()
        Dim _bloodBankBll As New BloodBankBLL()
        Dim _dtBloodGroups As New DataTable
        Dim _dv As New DataView

        _dtBloodGroups = _bloodBankBll.GetBloodGroups("", "")

        ' Sorting the default view sets the alias order for both blood-group dropdowns that bind
        ' to _dv below.
        _dv = _dtBloodGroups.DefaultView
        _dv.Sort = "BGC_Alias asc"

        DRPbloodGroups.Items.Clear()
        DRPbloodGroups.DataSource = _dv
        DRPbloodGroups.DataTextField = "BGC_Alias"
        DRPbloodGroups.DataValueField = "BG_Code"
        DRPbloodGroups.DataBind()
        DRPbloodGroups.Items.Insert(0, "--Select--")

        cmb_bloodgroup.Items.Clear()
        cmb_bloodgroup.DataSource = _dv
        cmb_bloodgroup.DataTextField = "BGC_Alias"
        cmb_bloodgroup.DataValueField = "BG_Code"
        cmb_bloodgroup.DataBind()
        cmb_bloodgroup.Items.Insert(0, "--Select Blood Group--")

        ' Both blood-group dropdowns have already copied their items during DataBind, so clearing
        ' the rows that _dv views does not change their contents.
        _dtBloodGroups.Clear()
        ' Trim on the session value turns a missing HoCode into a string, so the call always
        ' receives a String argument.
        _dtBloodGroups = _bloodBankBll.GetCamps("", Trim(Session("HoCode")))
        cmb_Camp.Items.Clear()
        cmb_Camp.DataSource = _dtBloodGroups
        cmb_Camp.DataTextField = "Camp"
        cmb_Camp.DataValueField = "CAMPN_ID"
        cmb_Camp.DataBind()
        cmb_Camp.Items.Insert(0, "--Select Camp--")

        _dtBloodGroups.Clear()
        _dtBloodGroups = _bloodBankBll.GetBloodBankRacks("", Trim(Session("HoCode")))
        cmbrack.Items.Clear()
        cmbrack.DataSource = _dtBloodGroups
        cmbrack.DataTextField = "BBRC_RACKNAME"
        cmbrack.DataValueField = "BBRC_RACKID"
        cmbrack.DataBind()
        cmbrack.Items.Insert(0, "--Select Rack--")

    End Sub

    ''' <summary>
    ''' Routes on the posted "SearchBy" value. Seven recognised values map to three searches. Any
    ''' other or missing value runs no search, leaving every grid as it was rendered.
    ''' </summary>
    Protected Sub btnSearch_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.ServerClick
        Select Case Request("SearchBy")
            Case "Patient ID", "Patient Name", "Blood Group"
                SearchPatient()
            Case "Blood Bag", "Segment No"
                SearchBloodBag()
            Case "Donor", "Camp"
                SearchDonarOrCamp()
        End Select

    End Sub
    ''' <summary>
    ''' Builds a WHERE fragment in which every clause starts with " AND ", so the clauses chain onto
    ''' the business layer's query and all entered criteria must match together. Single quotes are
    ''' doubled: a name typed as o'neil becomes like '%O''NEIL%'. Paging calls this method again, so
    ''' it re-reads the current textbox values each time.
    ''' </summary>
    Private Sub SearchPatient()
        Dim _bloodBankBll As New BloodBankBLL()
        Dim _dtSearchInfo As New DataTable
        Dim _patientWhere As String
        Dim _patientbll As New PatientBLL

        _patientWhere = ""

        Dim strPatientNumber As String = ""
        Try

            'Input Validations
            If txtSearchPatientID.Value.Trim.Length > 0 Or txtSearchName.Value.Trim.Length > 0 Or DRPbloodGroups.SelectedIndex > 0 Then
                If txtSearchPatientID.Value.Trim() <> "" Then
                    ' The typed ID is normalised by PatientNumberConvert and written back to the
                    ' textbox. The user then sees the converted number, and a later page change
                    ' searches with that value.
                    strPatientNumber = _patientbll.PatientNumberConvert(txtSearchPatientID.Value.Trim())
                    _patientWhere &= " AND P.pt_no = '" & strPatientNumber.Trim().Replace("'", "''") & "'"
                    txtSearchPatientID.Value = strPatientNumber.Trim()
                End If
                If txtSearchName.Value.Trim() <> "" Then
                    _patientWhere &= " AND P.PTC_PTNAME  like '%" & txtSearchName.Value.Trim().ToUpper().Replace("'", "''") & "%'"
                End If
                ' LIKE with wildcards on both sides means the selected code matches any BG_CODE
                ' that contains it, not only an exact match.
                If DRPbloodGroups.SelectedIndex <> 0 Then
                    _patientWhere &= " AND BG.BG_CODE  like '%" & DRPbloodGroups.SelectedValue.Trim().Replace("'", "''") & "%'"
                End If
                _dtSearchInfo = _bloodBankBll.getPatinetSearchInfo(_patientWhere, "")
                ' When there are no rows the grid is not rebound; only the client-side divs are
                ' toggled. Any earlier results remain in the hidden grid.
                If _dtSearchInfo.Rows.Count > 0 Then
                    grdPatients.DataSource = _dtSearchInfo
                    grdPatients.DataBind()
                    _gen.RunScript(Me, "$('#SearchListDiv').show();", False)
                    _gen.RunScript(Me, "$('#infodiv').hide();", False)
                Else
                    _gen.RunScript(Me, "$('#infodiv').show();", False)
                    _gen.RunScript(Me, "$('#SearchListDiv').hide();", False)
                End If
            Else
                _gen.RunScript(Me, "ShowError('Warning','Please enter any search criteria');", False)
                txtSearchPatientID.Focus()
            End If


        Catch ex As Exception
            ' Any failure, including from the business layer, is logged and shown as a generic
            ' error. The grid is then emptied so results from an earlier search are not displayed
            ' beside the error.
            _gen.AddToLogFile("Error in Blood Patient Search=>SearchPatient()", ex, "", "")
            _gen.RunScript(Me, "ShowError('Error','Something Wrong Happens ');", False)
            grdPatients.DataSource = Nothing
            grdPatients.DataBind()
        End Try

    End Sub
    ''' <summary>
    ''' Validates that at least one of seven criteria is given, then builds an AND-chained WHERE
    ''' fragment. Expiry dates are an all-or-nothing pair: only one date shows a warning and exits
    ''' before querying. An unparsable date throws and lands in the catch block. After binding, it
    ''' decides whether the rescreening button and the grid's last column are shown.
    ''' </summary>
    Private Sub SearchBloodBag()
        Dim _bloodBankBll As New BloodBankBLL()
        Dim _dtSearchInfo As New DataTable
        Dim _Where As String
        Dim _patientbll As New PatientBLL

        _Where = ""

        Try

            If txtBloodBag.Value.Trim().Length > 0 Or txtSegNo.Value.Trim.Length > 0 Or cmb_Component.SelectedIndex > 0 Or cmb_issueStatus.SelectedIndex > 0 Or cmbrack.SelectedIndex > 0 Or txtFrmExpiry.Value.Trim().Length > 0 Or txtToExpiry.Value.Trim().Length > 0 Then
                Dim fDate As Date
                Dim tDate As Date

                If txtBloodBag.Value.Trim <> "" Then
                    _Where &= " AND Upper(BD.BCSD_FINALBAGNO) like '%" & txtBloodBag.Value.ToUpper.Trim.Replace("'", "''") & "%'"
                End If

                If cmb_Component.SelectedIndex > 0 Then
                    ' cmb_Component.Value is the selected option's value. It is upper-cased so the
                    ' substring match on the upper-cased column ignores case.
                    _Where &= " AND Upper(BC.BCC_COMPONENTNAME) like '%" & cmb_Component.Value.ToUpper.Trim.Replace("'", "''") & "%'"
                End If

                If cmb_issueStatus.SelectedIndex > 0 Then
                    ' The parentheses keep the OR inside this single clause, so the other AND
                    ' filters still apply to rows matched by either alternative.
                    _Where &= " AND (Upper(BD.BCSD_ISSUEDSTATUS) like '%" & cmb_issueStatus.Value.ToUpper.Trim.Replace("'", "''") & "%' or BD.BCSD_ISSUEDSTATUS like '%S%' ) "
                End If

                If cmbrack.SelectedIndex > 0 Then
                    _Where &= " AND BD.BCSD_RACKID like '%" & cmbrack.Value.Trim.Replace("'", "''") & "%'"
                End If

                If txtSegNo.Value.Trim.Length > 0 Then
                    _Where &= "  and BD.BCSD_SEGMENTNO like '%" & txtSegNo.Value.ToUpper.Trim.Replace("'", "''") & "%' "
                End If

                ' Example: from-date filled and to-date empty produces the "Must enter To date"
                ' warning and no query. Both empty adds no date clause at all.
                If txtFrmExpiry.Value.Trim.Length > 0 AndAlso txtToExpiry.Value.Trim.Length = 0 Then
                    _gen.RunScript(Me, "ShowError('Warning','Must enter To date ')", False)
                    txtToExpiry.Focus()
                    Exit Sub
                Else
                    If txtFrmExpiry.Value.Trim.Length = 0 AndAlso txtToExpiry.Value.Trim.Length > 0 Then
                        _gen.RunScript(Me, "ShowError('Warning','Must enter from date')", False)
                        txtFrmExpiry.Focus()
                        Exit Sub
                    Else
                        If txtFrmExpiry.Value.Trim.Length > 0 AndAlso txtToExpiry.Value.Trim.Length > 0 Then
                            ' Dates must be in day-first dd/MM/yyyy form. A failed parse throws,
                            ' so the catch block logs it and clears the grid.
                            If _gen.ConvertToDate(txtFrmExpiry.Value.Trim, fDate, "dd/MM/yyyy") = False Then
                                Throw New Exception("Invalid From Date")
                            End If
                            If _gen.ConvertToDate(txtToExpiry.Value.Trim, tDate, "dd/MM/yyyy") = False Then
                                Throw New Exception("Invalid To Date")
                            End If
                            If fDate > tDate Then
                                _gen.RunScript(Me, "ShowError('Warning','From date should be less than to date ')", False)
                                txtFrmExpiry.Focus()
                                Exit Sub
                            End If
                            ' The parsed Date values, not the raw text, are re-formatted with the
                            ' invariant culture. The to_date mask matches that format. BETWEEN
                            ' includes both end dates.
                            _Where = _Where & " and BD.BCSH_EXPIRYDATE between to_date('" & fDate.ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture) & "', 'DD/MM/YYYY') and to_date('" & tDate.ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture) & "', 'DD/MM/YYYY')"
                        End If
                    End If
                End If

                _dtSearchInfo = _bloodBankBll.getBloodBagSearchInfo(_Where, Trim(Session("HoCode")))
                If _dtSearchInfo.Rows.Count > 0 Then
                    grdBldBag.DataSource = _dtSearchInfo
                    grdBldBag.DataBind()
                    _gen.RunScript(Me, "$('#DivBagSearchResult').show();", False)
                    _gen.RunScript(Me, "$('#divBagEmpty').hide();", False)
                Else
                    _gen.RunScript(Me, "$('#divBagEmpty').show();", False)
                    _gen.RunScript(Me, "$('#DivBagSearchResult').hide();", False)
                End If

                'Rescreening
                Dim usCount As Integer = 0
                ' Counts rows on the current grid page whose hidden status is "N", ignoring case
                ' and surrounding spaces. These are the rows that btnRescreening_ServerClick
                ' accepts.
                Dim rowGrid As GridViewRow
                For Each rowGrid In grdBldBag.Rows
                    If UCase(Trim(CType(rowGrid.FindControl("hdnStatus"), HtmlInputHidden).Value)) = "N" Then
                        usCount = usCount + 1
                    End If
                Next
                ' The button and the last column are hidden only when the results are non-empty,
                ' no row on this page has status "N", and the request carries no "SearchValue"
                ' (Len of a missing value is 0). Example: three rows all with a status other than
                ' N and no SearchValue hides them. One "N" row keeps the button visible. HeaderRow
                ' is read only when rows were bound, so a header exists.
                If usCount <= 0 And Len(Request("SearchValue")) <= 0 And _dtSearchInfo.Rows.Count > 0 Then
                    btnRescreening.Visible = False
                    Dim rowGrid2 As GridViewRow
                    For Each rowGrid2 In grdBldBag.Rows
                        rowGrid2.Cells(rowGrid2.Cells.Count - 1).Visible = False
                    Next
                    grdBldBag.HeaderRow.Cells(grdBldBag.HeaderRow.Cells.Count - 1).Visible = False
                Else
                    btnRescreening.Visible = True
                End If
            Else
                _gen.RunScript(Me, "ShowError('Warning','Please enter any search criteria');", False)
                txtBloodBag.Focus()
            End If


        Catch ex As Exception
            _gen.AddToLogFile("Error in Blood Patient Search=>SearchBloodBag()", ex, "", "")
            _gen.RunScript(Me, "ShowError('Error','Something Wrong Happens ');", False)
            grdBldBag.DataSource = Nothing
            grdBldBag.DataBind()
        End Try

    End Sub
    ''' <summary>
    ''' Same pattern as the other searches, with five optional criteria combined by AND. Each text
    ''' criterion is upper-cased and matched as a substring, so a partial mobile number or place
    ''' name finds every donor whose value contains it.
    ''' </summary>
    Private Sub SearchDonarOrCamp()
        Dim _bloodBankBll As New BloodBankBLL()
        Dim _dtSearchInfo As New DataTable
        Dim _Where As String
        Dim _patientbll As New PatientBLL

        _Where = ""

        Try

            If txtDonar.Value.Trim().Length > 0 Or cmb_Camp.SelectedIndex > 0 Or cmb_bloodgroup.SelectedIndex > 0 Or txtCampPlace.Value.Trim.Length > 0 Or txtMobileSearch.Value.Trim.Length > 0 Then

                If txtDonar.Value.Trim <> "" Then
                    _Where &= " AND upper(D.DNC_NAME) like '%" & txtDonar.Value.ToUpper.Trim.Replace("'", "''") & "%'"
                End If

                If cmb_Camp.SelectedIndex > 0 Then
                    ' The camp filter is also a substring LIKE on the ID, so a selected ID matches
                    ' any camp ID that contains it.
                    _Where &= " AND   upper(C.CAMPN_ID) like '%" & cmb_Camp.Value.ToUpper.Trim.Replace("'", "''") & "%'"
                End If

                If cmb_bloodgroup.SelectedIndex > 0 Then
                    _Where &= " AND   D.DNC_GROUP like '%" & cmb_bloodgroup.Value.Trim.Replace("'", "''") & "%'"
                End If

                If txtCampPlace.Value.Trim.Length > 0 Then
                    _Where &= " AND   upper(C.CAMPC_PLACE) like '%" & txtCampPlace.Value.Trim.ToUpper.Replace("'", "''") & "%'"
                End If

                If txtMobileSearch.Value.Trim.Length > 0 Then
                    _Where &= " AND   upper(D.DNC_MOBILE) like '%" & txtMobileSearch.Value.Trim.ToUpper.Replace("'", "''") & "%'"
                End If

                ' Results are limited to the session's HoCode, like the camp and rack lists loaded
                ' in loadBloodGroups.
                _dtSearchInfo = _bloodBankBll.getDonarCampSearchInfo(_Where, Trim(Session("HoCode")))
                If _dtSearchInfo.Rows.Count > 0 Then
                    grdDonarCamp.DataSource = _dtSearchInfo
                    grdDonarCamp.DataBind()
                    _gen.RunScript(Me, "$('#divDonarCamp').show();", False)
                    _gen.RunScript(Me, "$('#divEmptyDonarCamp').hide();", False)
                Else
                    _gen.RunScript(Me, "$('#divEmptyDonarCamp').show();", False)
                    _gen.RunScript(Me, "$('#divDonarCamp').hide();", False)
                End If
            Else
                _gen.RunScript(Me, "ShowError('Warning','Please enter any search criteria');", False)
                txtDonar.Focus()
            End If


        Catch ex As Exception
            _gen.AddToLogFile("Error in Blood Patient Search=>SearchDonarOrCamp()", ex, "", "")
            _gen.RunScript(Me, "ShowError('Error','Something wrong happens ');", False)
            grdDonarCamp.DataSource = Nothing
            grdDonarCamp.DataBind()
        End Try

    End Sub

    ''' <summary>
    ''' Resets only the patient criteria and empties the patient grid. The result divs' visibility
    ''' is not changed here.
    ''' </summary>
    Protected Sub btnClear_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.ServerClick
        txtSearchName.Value = ""
        txtSearchPatientID.Value = ""
        DRPbloodGroups.SelectedIndex = 0
        grdPatients.DataSource = Nothing
        grdPatients.DataBind()
    End Sub
    ''' <summary>
    ''' PAtient search
    ''' </summary>
    Protected Sub grdPatients_PageIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grdPatients.PageIndexChanging

        ' The new page index must be set before the search reruns, because the DataBind inside
        ' SearchPatient renders the page that PageIndex selects. The query is rebuilt from the
        ' current textbox values.
        grdPatients.PageIndex = e.NewPageIndex
        SearchPatient()

    End Sub

    ''' <summary>
    ''' Blood Bag Search
    ''' </summary>
    Protected Sub btnBagSearch_ServerClick(sender As Object, e As System.EventArgs) Handles btnBagSearch.ServerClick
        SearchBloodBag()
    End Sub

    ''' <summary>
    ''' Returns every blood-bag criterion to its empty or placeholder state, so the next
    ''' SearchBloodBag call hits the "enter any search criteria" guard until something is chosen.
    ''' </summary>
    Protected Sub btnBagClear_ServerClick(sender As Object, e As System.EventArgs) Handles btnBagClear.ServerClick
        txtBloodBag.Value = ""
        cmb_Component.SelectedIndex = 0
        cmb_issueStatus.SelectedIndex = 0
        cmbrack.SelectedIndex = 0
        txtFrmExpiry.Value = ""
        txtToExpiry.Value = ""
        txtSegNo.Value = ""
        grdBldBag.DataSource = Nothing
        grdBldBag.DataBind()
    End Sub

    ''' <summary>
    ''' Same ordering as patient paging: set PageIndex first, then rerun the query so the
    ''' rescreening visibility logic is evaluated for the new page.
    ''' </summary>
    Protected Sub grdBldBag_PageIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grdBldBag.PageIndexChanging

        grdBldBag.PageIndex = e.NewPageIndex
        SearchBloodBag()

    End Sub

    ''' <summary>
    ''' Blood Donor Camp Search
    ''' </summary>
    Protected Sub btnSearchDonCamp_ServerClick(sender As Object, e As System.EventArgs) Handles btnSearchDonCamp.ServerClick
        SearchDonarOrCamp()
    End Sub

    ''' <summary>
    ''' Clears the donor criteria and the SMS text and unchecks the SMS-details box. The donor grid
    ''' keeps its current rows.
    ''' </summary>
    Protected Sub btnClearDonCamp_ServerClick(sender As Object, e As System.EventArgs) Handles btnClearDonCamp.ServerClick
        txtDonar.Value = ""
        cmb_Camp.SelectedIndex = 0
        cmb_bloodgroup.SelectedIndex = 0
        txtCampPlace.Value = ""
        txt_SMSContent.Value = ""
        Chk_VisibleSmSDet.Checked = False
    End Sub

    ''' <summary>
    ''' Collects one DTO per checked row on the current grid page only, with the trimmed mobile
    ''' number and the upper-cased message text. Every exit path re-issues the show/hide scripts,
    ''' because visibility set by the previous response's scripts does not carry over to this
    ''' postback. GoTo 1 jumps to the end of the method as an early return.
    ''' </summary>
    Protected Sub btnSendSMS_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnSendSMS.Click
        Dim _bloodBankBll As New BloodBankBLL
        Dim bResult As Boolean
        Dim ListSmsAdd As New List(Of BloodBankDonorRemainderDTO)
        Dim _SmsDto As BloodBankDonorRemainderDTO
        bResult = False

        If txt_SMSContent.Value.Trim.Length <= 0 Then
            txt_SMSContent.Focus()
            _gen.RunScript(Me, "ShowError('Warning','Please enter any SMS text');", False)
            _gen.RunScript(Me, "$('#divDonarCamp').show();  $('#divSMS').show();", False)
            _gen.RunScript(Me, "$('#divEmptyDonarCamp').hide();", False)
            GoTo 1
        End If

        ' With an empty grid, nothing is sent and no message is shown.
        If grdDonarCamp.Rows.Count > 0 Then
            For GridRowCount As Integer = 0 To grdDonarCamp.Rows.Count - 1
                _SmsDto = New BloodBankDonorRemainderDTO
                If CType(grdDonarCamp.Rows(GridRowCount).FindControl("chk_SendSms"), System.Web.UI.HtmlControls.HtmlInputCheckBox).Checked Then
                    _SmsDto.Mobile = CType(grdDonarCamp.Rows(GridRowCount).FindControl("lblMobile"), Label).Text.Trim
                    _SmsDto.SMSText = txt_SMSContent.Value.Trim.ToUpper

                    ListSmsAdd.Add(_SmsDto)
                End If
            Next
            ' The business call is made only when at least one donor is checked; otherwise a
            ' warning is shown and the method ends.
            If ListSmsAdd.Count > 0 Then
                bResult = _bloodBankBll.CheckAndSendSMSOnRemindDonors(ListSmsAdd, Trim(Session("HoCode")))
            Else
                _gen.RunScript(Me, "ShowError('Warning','Please select any donor');", False)
                _gen.RunScript(Me, "$('#divDonarCamp').show();  $('#divSMS').show();", False)
                _gen.RunScript(Me, "$('#divEmptyDonarCamp').hide();", False)
                GoTo 1
            End If


            ' On success the text and the checkbox are reset and the SMS panel is hidden, so a
            ' second click would hit the empty-text warning rather than resend.
            If bResult Then
                _gen.RunScript(Me, "ShowError('Info','SMS added');", False)
                _gen.RunScript(Me, "$('#divDonarCamp').show();  $('#divSMS').hide();", False)
                _gen.RunScript(Me, "$('#divEmptyDonarCamp').hide();", False)
                Chk_VisibleSmSDet.Checked = False
                txt_SMSContent.Value = ""
            Else
                _gen.RunScript(Me, "ShowError('Error','Something Wrong Happens ');", False)
                _gen.RunScript(Me, "$('#divDonarCamp').show();  $('#divSMS').show();", False)
                _gen.RunScript(Me, "$('#divEmptyDonarCamp').hide();", False)
            End If


        End If
1:
    End Sub

    ''' <summary>
    ''' Rebinding the page discards the row checkboxes, so selections on the previous page are lost.
    ''' The SMS panel is re-shown because the search itself emits scripts only for the result divs.
    ''' </summary>
    Protected Sub grdDonarCamp_PageIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grdDonarCamp.PageIndexChanging
        grdDonarCamp.PageIndex = e.NewPageIndex
        SearchDonarOrCamp()
        If Chk_VisibleSmSDet.Checked Then
            _gen.RunScript(Me, " $('#divSMS').show();", False)
        End If
    End Sub

    ''' <summary>
    ''' Sends only rows that are both checked and carry status "N". This test trims but does not
    ''' upper-case, unlike the count in SearchBloodBag. With no qualifying row it warns and jumps to
    ''' SkipHere. The grid is not rebound after the update, so the statuses shown stay as they were
    ''' until the next search.
    ''' </summary>
    Protected Sub btnRescreening_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRescreening.ServerClick
        Try
            Dim _bloodBankBll As New BloodBankBLL
            Dim _listRescreeingDto As New List(Of BloodBankBagRescreeningDto)
            Dim rowGrid As GridViewRow

            'SET GRID CONTENTS TO LIST 
            For Each rowGrid In grdBldBag.Rows
                ' Checked to skip any non-data rows before FindControl looks up the row's
                ' checkbox, hidden field and label.
                If rowGrid.RowType = DataControlRowType.DataRow Then
                    If CType(rowGrid.FindControl("chkReSc"), System.Web.UI.HtmlControls.HtmlInputCheckBox).Checked And (CType(rowGrid.FindControl("hdnStatus"), HtmlInputHidden).Value.Trim = "N") Then
                        Dim _rescreeningDto As New BloodBankBagRescreeningDto
                        _rescreeningDto.BagNo = CType(rowGrid.FindControl("lblBgNo"), Label).Text.Trim
                        _listRescreeingDto.Add(_rescreeningDto)

                    End If
                End If
            Next

            ' The result divs are re-shown on every path, since the postback otherwise renders
            ' them in their markup default state.
            If _listRescreeingDto.Count <= 0 Then
                _gen.RunScript(Me, "$('#grdBldBag_chkALL').focus();ShowError('Warning','Please select any bag');", True)
                _gen.RunScript(Me, "$('#DivBagSearchResult').show();", False)
                _gen.RunScript(Me, "$('#divBagEmpty').hide();", False)
                GoTo SkipHere
            End If

            'SAVE TO DATABASE
            If Not _bloodBankBll.UpdateReScreening(_listRescreeingDto, Trim(Session("HoCode"))) Then
                _gen.RunScript(Me, "ShowError('Error','Failed to update reScreening');", True)
            Else
                _gen.RunScript(Me, "ShowError('Info','Data updated successfully');", True)
            End If
            _gen.RunScript(Me, "$('#DivBagSearchResult').show();", False)
            _gen.RunScript(Me, "$('#divBagEmpty').hide();", False)

        Catch ex As Exception
            ' Any exception, including a missing or differently typed control in a row, is logged
            ' and reported with a generic message. No update result is shown in that case.
            _gen.AddToLogFile("Error in Blood Blood Bag Search=>btnRescreening_ServerClick()", ex, "", "")
            _gen.RunScript(Me, "ShowError('Error','Something Wrong Happens ');", False)
        End Try
SkipHere:
    End Sub


End Class
