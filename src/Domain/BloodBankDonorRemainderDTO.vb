Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' One SMS reminder to a donor: the mobile number and the text to send.
    ''' </summary>
    Public Class BloodBankDonorRemainderDTO
        Public Property Mobile As String
        Public Property SMSText As String
    End Class
End Namespace
