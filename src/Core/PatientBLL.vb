Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' Patient rules used by the blood bank search.
    ''' </summary>
    Public Class PatientBLL

        ''' <summary>
        ''' The patient number in the form it is stored: trimmed and upper-case.
        ''' </summary>
        Public Function PatientNumberConvert(ByVal patientNumber As String) As String
            Return patientNumber.Trim().ToUpperInvariant()
        End Function
    End Class
End Namespace
