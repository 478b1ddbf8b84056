Imports System.Configuration
Imports Cylaza.Mediware.CAS.Domain
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' The blood bank's lookups, searches and updates, on the database named by the BloodBank
    ''' connection string. A where-fragment from the page is appended as it is; a hospital code,
    ''' where not empty, leaves out the rows of other hospitals.
    ''' </summary>
    Public Class BloodBankBLL

        Public Function GetBloodGroups(ByVal where As String, ByVal hoCode As String) As DataTable
            Return Query("SELECT BG.BG_CODE AS ""BG_CODE"", BG.BGC_ALIAS AS ""BGC_ALIAS"" FROM BB_BLOODGROUP BG WHERE 1 = 1", where, Nothing, hoCode, "BG.BG_CODE")
        End Function

        Public Function GetCamps(ByVal where As String, ByVal hoCode As String) As DataTable
            Return Query("SELECT C.CAMPN_ID AS ""CAMPN_ID"", C.CAMPC_NAME AS ""Camp"" FROM BB_CAMP C WHERE 1 = 1", where, "C.HO_CODE", hoCode, "C.CAMPC_NAME")
        End Function

        Public Function GetBloodBankRacks(ByVal where As String, ByVal hoCode As String) As DataTable
            Return Query("SELECT R.BBRC_RACKID AS ""BBRC_RACKID"", R.BBRC_RACKNAME AS ""BBRC_RACKNAME"" FROM BB_RACK R WHERE 1 = 1", where, "R.HO_CODE", hoCode, "R.BBRC_RACKNAME")
        End Function

        Public Function getPatinetSearchInfo(ByVal where As String, ByVal hoCode As String) As DataTable
            Throw New NotImplementedException()
        End Function

        Public Function getBloodBagSearchInfo(ByVal where As String, ByVal hoCode As String) As DataTable
            Throw New NotImplementedException()
        End Function

        Public Function getDonarCampSearchInfo(ByVal where As String, ByVal hoCode As String) As DataTable
            Throw New NotImplementedException()
        End Function

        Public Function UpdateReScreening(ByVal bags As List(Of BloodBankBagRescreeningDto), ByVal hoCode As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function CheckAndSendSMSOnRemindDonors(ByVal reminders As List(Of BloodBankDonorRemainderDTO), ByVal hoCode As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Private Shared Function Connect() As NpgsqlConnection
            Dim connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("BloodBank").ConnectionString)
            connection.Open()
            Return connection
        End Function

        ''' <summary>
        ''' Runs sql with the fragment appended, then the hospital filter on hoColumn, then the order.
        ''' </summary>
        Private Shared Function Query(ByVal sql As String, ByVal where As String, ByVal hoColumn As String, ByVal hoCode As String, ByVal orderBy As String) As DataTable
            Using connection As NpgsqlConnection = Connect(), command As New NpgsqlCommand(sql & where, connection)
                If hoColumn IsNot Nothing AndAlso Not String.IsNullOrEmpty(hoCode) Then
                    command.CommandText &= " AND " & hoColumn & " = @hoCode"
                    command.Parameters.AddWithValue("hoCode", hoCode)
                End If
                command.CommandText &= " ORDER BY " & orderBy
                Dim table As New DataTable()
                Using adapter As New NpgsqlDataAdapter(command)
                    adapter.Fill(table)
                End Using
                Return table
            End Using
        End Function
    End Class
End Namespace
