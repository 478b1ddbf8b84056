Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' A blood bag to send back for re-screening.
    ''' </summary>
    Public Class BloodBankBagRescreeningDto
        Public Property BagNo As String
    End Class
End Namespace
