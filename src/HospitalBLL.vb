Namespace Cylaza.Mediware.CAS.Domain

    Public Class HospitalBLL
    End Class

End Namespace
