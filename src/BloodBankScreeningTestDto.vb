Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>One donor screening as the page saves it.</summary>
    Public Class BloodBankScreeningTestDto
        Public Property ScreeningCode As String
        Public Property DonorID As String
        Public Property NameBloodGroup As String
        Public Property RHtypeBloodGroup As String
        ''' <summary>
        ''' When this is not blank, InsertScreeningTestInfo also copies it to the donor's DNC_GROUP.
        ''' In the tests, group B with Negative polarity is saved as BNEG.
        ''' </summary>
        Public Property BloodGroup As String
        Public Property WeightONScreening As Double
        ''' <summary>
        ''' Pulse, blood pressures and temperature are text, so a blank value can be stored as NULL
        ''' rather than a number.
        ''' </summary>
        Public Property pulse As String
        Public Property sbp As String
        Public Property dbp As String
        Public Property temperature As String
        Public Property ReactionStatus As String
        Public Property Reactions As String
        ''' <summary>
        ''' This and the flags after it are saved as "N" when Nothing; any other text, such as "Y",
        ''' is stored as given.
        ''' </summary>
        Public Property minusA As String
        Public Property minusAB As String
        Public Property AC As String
        Public Property AntiH As String
        Public Property minusB As String
        Public Property BC As String
        Public Property minusD As String
        Public Property Lectin As String
        Public Property OC As String
        Public Property SC As String
        Public Property AbnormalHemoglobin As String
        Public Property antiHIV As String
        Public Property HBSAG As String
        Public Property HCV As String
        Public Property HighlowBP As String
        Public Property IrregundantB As String
        Public Property MP As String
        Public Property VDRL As String
        ''' <summary>
        ''' Each entry becomes one BB_SCREENING_INFECTION row and replaces the screening's earlier
        ''' rows. Nothing saves no rows.
        ''' </summary>
        Public Property InfNames As List(Of BloodInfectionDTO)
        Public Property RecommendedStatus As String
        Public Property Reason As String
        Public Property MaxBloodDrown As Double
        Public Property HemoglobinLevel As Double
        Public Property LabTech As String
        Public Property ScreeningDate As Date
        Public Property Remarks As String
        Public Property User As String
    End Class
End Namespace
