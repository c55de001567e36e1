Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>A branch's blood bank settings.</summary>
    Public Class BloodBankParamSetingDTO
        Public Property MinWeight As Double
        Public Property HaemoLower As Double
        Public Property HaemoUpper As Double
        Public Property Infectionstypes As String
        Public Property MaleWeigthBetwee45and55 As Double
        Public Property MaleWeigthAbove55 As Double
        Public Property FemaleWeigthAbove45 As Double
        ''' <summary>
        ''' DBP and SBP each have a lower and an upper bound. No code in this class checks that the
        ''' lower bound is below the upper one.
        ''' </summary>
        Public Property DBPLowerLimit As Double
        Public Property DBPUpperLimit As Double
        Public Property SBPLowerLimit As Double
        Public Property SBPUpperLimit As Double
    End Class
End Namespace
