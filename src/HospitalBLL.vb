Namespace Cylaza.Mediware.CAS.Domain

    Public Class HospitalBLL

        ' The hospital's settings, from the appSettings of Web.config.
        Public Function GetHospital() As Cylaza.Mediware.CAS.Core.HospitalDto
            Return New Cylaza.Mediware.CAS.Core.HospitalDto With {.HospitalDecimal = CInt(ConfigurationManager.AppSettings("HospitalDecimal"))}
        End Function

    End Class

End Namespace
