Imports Cylaza.Mediware.CAS.Domain
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' The blood bank's lookups, searches and updates, on the database named by the BloodBank
    ''' connection string. A where-fragment from the page is appended as it is; a hospital code,
    ''' where not empty, leaves out the rows of other hospitals.
    ''' </summary>
    Public Class BloodBankBLL

        ''' <summary>
        ''' Passes Nothing as the hospital column, so Query never adds the hospital filter here and
        ''' every hospital's groups come back, whatever hoCode holds; rows are ordered by BG_CODE.
        ''' </summary>
        Public Function GetBloodGroups(ByVal where As String, ByVal hoCode As String) As DataTable
            Return Query("SELECT BG.BG_CODE AS ""BG_CODE"", BG.BGC_ALIAS AS ""BGC_ALIAS"" FROM BB_BLOODGROUP BG WHERE 1 = 1", where, Nothing, hoCode, "BG.BG_CODE")
        End Function

        ''' <summary>
        ''' Only the camps whose HO_CODE equals hoCode are returned when hoCode is non-empty,
        ''' ordered by camp name; the same hospital rule holds for the racks below.
        ''' </summary>
        Public Function GetCamps(ByVal where As String, ByVal hoCode As String) As DataTable
            Return Query("SELECT C.CAMPN_ID AS ""CAMPN_ID"", C.CAMPC_NAME AS ""Camp"" FROM BB_CAMP C WHERE 1 = 1", where, "C.HO_CODE", hoCode, "C.CAMPC_NAME")
        End Function

        Public Function GetBloodBankRacks(ByVal where As String, ByVal hoCode As String) As DataTable
            Return Query("SELECT R.BBRC_RACKID AS ""BBRC_RACKID"", R.BBRC_RACKNAME AS ""BBRC_RACKNAME"" FROM BB_RACK R WHERE 1 = 1", where, "R.HO_CODE", hoCode, "R.BBRC_RACKNAME")
        End Function

        ''' <summary>
        ''' Patients (P) with their blood group (BG).
        ''' </summary>
        Public Function getPatinetSearchInfo(ByVal where As String, ByVal hoCode As String) As DataTable
            ' The LEFT JOIN keeps patients whose blood group is missing or unknown, with
            ' BLOODGROUP null. The birth date is turned into DD/MM/YYYY text by the database, so
            ' the grid receives a string rather than a date.
            Return Query("SELECT P.PT_NO AS ""pt_no"", P.PTC_SALUTATION AS ""Salutation"", P.PTC_PTNAME AS ""FIRSTNAME"", " &
                "to_char(P.PTD_DOB, 'DD/MM/YYYY') AS ""DOB"", P.PTC_SEX AS ""PTC_SEX"", P.PTC_ADDRESS AS ""ADDRESS"", " &
                "P.PTC_PRPHONE AS ""PTC_PRPHONE"", P.PTC_MOBILE AS ""MOBILE"", BG.BGC_ALIAS AS ""BLOODGROUP"" " &
                "FROM PATIENT P LEFT JOIN BB_BLOODGROUP BG ON BG.BG_CODE = P.PTC_BLOODGROUP WHERE 1 = 1", where, "P.HO_CODE", hoCode, "P.PT_NO")
        End Function

        ''' <summary>
        ''' Bags (BD: a bag with its separation header's columns) with their component (BC).
        ''' </summary>
        Public Function getBloodBagSearchInfo(ByVal where As String, ByVal hoCode As String) As DataTable
            ' The inner query BD lays each bag's columns and its separation header's columns side
            ' by side, so the fragment and the hospital filter can use BD.HO_CODE or
            ' BD.BCSH_EXPIRYDATE directly. The plain JOIN to BB_COMPONENT drops bags whose
            ' component id has no match. A bag expiring today still reads 'Available'. An unknown
            ' issued code passes through as it is. A screening value other than S or R, null
            ' included, reads 'Not Screened'. A bag with no patient gets empty strings, not nulls.
            Return Query("SELECT BD.BCSD_FINALBAGNO AS ""BCSD_FINALBAGNO"", BD.BCSD_BLOODVOLUME AS ""BCSD_BLOODVOLUME"", BG.BGC_ALIAS AS ""BGC_ALIAS"", " &
                "to_char(BD.BCSH_EXPIRYDATE, 'DD/MM/YYYY') AS ""BCSH_EXPIRYDATE"", BD.BCSD_EXPIRYPERIODDAYS AS ""BCSD_EXPIRYPERIODDAYS"", " &
                "CASE WHEN BD.BCSH_EXPIRYDATE >= current_date THEN 'Available' ELSE 'Expired' END AS ""ExStatus"", " &
                "to_char(BD.BCSH_PROCESSDATE, 'DD/MM/YYYY') AS ""BCSH_PROCESSDATE"", BD.BCSH_PROCESSEDBY AS ""processedby"", " &
                "CASE BD.BCSD_ISSUEDSTATUS WHEN 'Y' THEN 'Issued' WHEN 'N' THEN 'Not Issued' WHEN 'D' THEN 'Marked As Damage' ELSE BD.BCSD_ISSUEDSTATUS END AS ""IssuedStatus"", " &
                "BD.BCSD_REMARKS AS ""Remarks"", BC.BCC_DESCRIPTION AS ""Component"", R.BBRC_RACKNAME AS ""BBRC_RACKNAME"", " &
                "BD.BCSD_SEGMENTNO AS ""BCSD_SEGMENTNO"", BD.BCSH_LOTNO AS ""BCSH_LOTNO"", " &
                "CASE BD.BCSD_SCREENING WHEN 'S' THEN 'Screened' WHEN 'R' THEN 'Sent For Re-Screening' ELSE 'Not Screened' END AS ""screening"", " &
                "COALESCE(BD.BR_PATIENTID, '') AS ""BR_PATIENTID"", COALESCE(P.PTC_PTNAME, '') AS ""PTC_PTNAME"", " &
                "CASE WHEN BD.BCSD_ISSUEDSTATUS = 'N' THEN 'True' ELSE 'False' END AS ""Visible"", BD.BCSD_ISSUEDSTATUS AS ""BCSD_ISSUEDSTATUS"" " &
                "FROM (SELECT D.*, H.BCSH_LOTNO, H.BCSH_PROCESSDATE, H.BCSH_EXPIRYDATE, H.BCSH_PROCESSEDBY, H.HO_CODE " &
                "FROM BB_COMPSEP_DETAIL D JOIN BB_COMPSEP_HEADER H ON H.BCSH_ID = D.BCSH_ID) BD " &
                "JOIN BB_COMPONENT BC ON BC.BCC_COMPONENTID = BD.BCC_COMPONENTID " &
                "LEFT JOIN BB_BLOODGROUP BG ON BG.BG_CODE = BD.BCSD_BLOODGROUP " &
                "LEFT JOIN BB_RACK R ON R.BBRC_RACKID = BD.BCSD_RACKID " &
                "LEFT JOIN PATIENT P ON P.PT_NO = BD.BR_PATIENTID WHERE 1 = 1", where, "BD.HO_CODE", hoCode, "BD.BCSD_FINALBAGNO")
        End Function

        ''' <summary>
        ''' Donors (D) with the camp (C) they gave at, and how often they have bled.
        ''' </summary>
        Public Function getDonarCampSearchInfo(ByVal where As String, ByVal hoCode As String) As DataTable
            ' COUNT is a correlated count of the donor's BB_BLEEDING rows, so it is 0 for a donor
            ' who never bled. AGE is the whole years of age() from the birth date to today.
            ' Ordering by name then DNN_ID keeps donors with the same name in a fixed order from
            ' one grid page to the next.
            Return Query("SELECT D.DNC_NAME AS ""DNC_NAME"", BG.BGC_ALIAS AS ""BGC_ALIAS"", " &
                "(SELECT count(*) FROM BB_BLEEDING B WHERE B.DNN_ID = D.DNN_ID) AS ""COUNT"", D.DNC_MOBILE AS ""MOBILE"", " &
                "D.DNC_ADDRESS AS ""ADDRESS"", D.DNC_SEX AS ""SEX"", date_part('year', age(D.DND_DOB))::integer AS ""AGE"", " &
                "D.DNN_WEIGHT AS ""WEIGHT"", to_char(D.DND_DOB, 'DD/MM/YYYY') AS ""DOB"", D.DNC_NATION AS ""NCC_NATION"", " &
                "D.DNC_MARRIED AS ""MARRIED"", D.DNC_DONORTYPE AS ""BDTC_NAME"", C.CAMPC_NAME AS ""CAMPC_NAME"", " &
                "to_char(C.CAMPD_DATE, 'DD/MM/YYYY') AS ""CAMPDATE"", C.CAMPC_PLACE AS ""CAMPC_PLACE"" " &
                "FROM BB_DONOR D LEFT JOIN BB_CAMP C ON C.CAMPN_ID = D.CAMPN_ID " &
                "LEFT JOIN BB_BLOODGROUP BG ON BG.BG_CODE = D.DNC_GROUP WHERE 1 = 1", where, "D.HO_CODE", hoCode, "D.DNC_NAME, D.DNN_ID")
        End Function

        ''' <summary>
        ''' Sends the bags back for re-screening, in one transaction.
        ''' </summary>
        Public Function UpdateReScreening(ByVal bags As List(Of BloodBankBagRescreeningDto), ByVal hoCode As String) As Boolean
            ' One UPDATE runs per bag. When hoCode is Nothing or empty, @p1 is '' and the bag is
            ' marked in any hospital; otherwise it is marked only under a header of that hospital.
            ' A bag number that matches nothing updates no row and still yields True.
            Return Write("UpdateReScreening", "UPDATE BB_COMPSEP_DETAIL D SET BCSD_SCREENING = 'R' FROM BB_COMPSEP_HEADER H " &
                "WHERE H.BCSH_ID = D.BCSH_ID AND D.BCSD_FINALBAGNO = @p0 AND (@p1 = '' OR H.HO_CODE = @p1)",
                bags.Select(Function(bag) New Object() {bag.BagNo, If(hoCode, "")}))
        End Function

        ''' <summary>
        ''' Queues the reminders in SMS_OUTBOX, in one transaction, for the larger program's SMS gateway.
        ''' </summary>
        Public Function CheckAndSendSMSOnRemindDonors(ByVal reminders As List(Of BloodBankDonorRemainderDTO), ByVal hoCode As String) As Boolean
            ' One outbox row is added per reminder. HO_CODE is stored as "" when hoCode is
            ' Nothing, and each row takes the server's local time. If any insert fails, for
            ' example a text longer than the column, the transaction is never committed and no row
            ' of the batch stays.
            Return Write("CheckAndSendSMSOnRemindDonors", "INSERT INTO SMS_OUTBOX (SMSC_MOBILE, SMSC_TEXT, HO_CODE, SMSD_CREATED) VALUES (@p0, @p1, @p2, @p3)",
                reminders.Select(Function(sms) New Object() {sms.Mobile, sms.SMSText, If(hoCode, ""), DateTime.Now}))
        End Function

        ''' <summary>
        ''' Each call opens its own connection, and the caller's Using closes it. It is opened here
        ''' so that Write can begin a transaction on it at once.
        ''' </summary>
        Private Shared Function Connect() As NpgsqlConnection
            Dim connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("BloodBank").ConnectionString)
            connection.Open()
            Return connection
        End Function

        ''' <summary>
        ''' Runs sql with the fragment appended, then the hospital filter on hoColumn, then the order.
        ''' </summary>
        Private Shared Function Query(ByVal sql As String, ByVal where As String, ByVal hoColumn As String, ByVal hoCode As String, ByVal orderBy As String) As DataTable
            ' The fragment is appended right after "WHERE 1 = 1", so it must start with a space
            ' and AND, such as " AND BD.BCSD_RACKID = 'R1'". An empty fragment keeps every row.
            Using connection As NpgsqlConnection = Connect(), command As New NpgsqlCommand(sql & where, connection)
                ' The filter is skipped when the column is Nothing or when hoCode is empty. The
                ' code itself goes in as a parameter, not as text.
                If hoColumn IsNot Nothing AndAlso Not String.IsNullOrEmpty(hoCode) Then
                    command.CommandText &= " AND " & hoColumn & " = @hoCode"
                    command.Parameters.AddWithValue("hoCode", hoCode)
                End If
                ' ORDER BY is added last because it has to close the statement. A fragment
                ' therefore cannot carry its own ORDER BY.
                command.CommandText &= " ORDER BY " & orderBy
                Dim table As New DataTable()
                Using adapter As New NpgsqlDataAdapter(command)
                    ' Fill reads every row into the table before the Using blocks close the
                    ' connection, so the returned table no longer needs the database.
                    adapter.Fill(table)
                End Using
                Return table
            End Using
        End Function

        ''' <summary>
        ''' Runs sql once for each row of parameters (@p0, @p1, ...) in one transaction; False, with
        ''' the error logged, where the database refuses.
        ''' </summary>
        Private Shared Function Write(ByVal caller As String, ByVal sql As String, ByVal rows As IEnumerable(Of Object())) As Boolean
            Try
                Using connection As NpgsqlConnection = Connect(), transaction As NpgsqlTransaction = connection.BeginTransaction()
                    ' The rows are a lazy Select, so each parameter array is built here, inside
                    ' the transaction. An exception while building one is caught below like a
                    ' database error.
                    For Each values As Object() In rows
                        ' A new command is made for each row so that parameters from the previous
                        ' row do not pile up. The names p0, p1, and so on match @p0 and @p1 in
                        ' sql.
                        Using command As New NpgsqlCommand(sql, connection, transaction)
                            For i As Integer = 0 To values.Length - 1
                                command.Parameters.AddWithValue("p" & i, values(i))
                            Next
                            command.ExecuteNonQuery()
                        End Using
                    Next
                    ' Commit is reached only after every row has run. An empty list commits
                    ' nothing and still returns True.
                    transaction.Commit()
                End Using
                Return True
            Catch ex As Exception
                ' Any failure, including a failed connection, is logged under the caller's name
                ' and turned into False instead of being thrown to the page.
                Call New GenFunction().AddToLogFile("Error in BloodBankBLL=>" & caller & "()", ex, "", "")
                Return False
            End Try
        End Function
    End Class
End Namespace
