Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>One infection found at a screening.</summary>
    Public Class BloodInfectionDTO
        Public Property BIC_CODE As String
    End Class
End Namespace
