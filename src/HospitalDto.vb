Namespace Cylaza.Mediware.CAS.Core

    Public Class HospitalDto

        ' Decimal places of the amounts that a bill prints.
        Public Property HospitalDecimal As Integer

    End Class

End Namespace
