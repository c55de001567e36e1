''' <summary>The rules, branches and error paths the page's jobs rest on.</summary>
Public Class RuleTests
    ''' <summary>
    ''' xUnit builds a new instance for every test case, theory rows included, so this setup runs
    ''' before each one and donor 9101 is added again every time.
    ''' </summary>
    Public Sub New()
        ResetBranches()
        AddDonor(9101)
    End Sub

    ''' <summary>
    ''' Each row gives the expected warning, then name and value pairs that Save posts after its own
    ''' good defaults, so the row's value wins. For example, the "txtDBP", "59" row posts a DBP of
    ''' 59 with hemoglobin 14 and a technician already filled in.
    ''' </summary>
    <Theory>
    <InlineData("Donor ID cannot be blank", "txtDonorID", "")>
    <InlineData("Please enter weight", "txtWeight", "")>
    <InlineData("Weight cannot be less than minimum limit", "txtWeight", "44")>
    <InlineData("Hemoglobin level is abnormal, Please change the status to Not Recommended", "txtHemoglobin", "11", "hdnhemoglobinstatus", "N")>
    <InlineData("Hemoglobin level cannot be blank", "txtHemoglobin", "")>
    <InlineData("Blood volume cannot be blank", "txtBloodVolume", "")>
    <InlineData("Lab Technican Name cannot be blank", "txtTechnician", "")>
    <InlineData("Screening Date cannot be blank", "txtScreeningDate", "")>
    <InlineData("Sorry, Unable to save...Something went wrong ", "txtScreeningDate", "2026-12-16")>
    <InlineData("Specify reason, if not recommended", "DRPstatus", "N")>
    <InlineData("DBP must be greater than 60 ", "txtDBP", "59")>
    <InlineData("DBP must be less than 100 ", "txtDBP", "101")>
    <InlineData("SBP must be greater than 100 ", "txtSBP", "99")>
    <InlineData("SBP must be less than 180 ", "txtSBP", "181")>
    <InlineData("Please enter Reactions", "ChkRections", "on")>
    <InlineData("Please select blood group", "DRPbloodGroups", "--Select--")>
    <InlineData("Please select polarity", "DRPBloodPolarity", "--Select--")>
    Public Sub EachBadInputGetsItsWarningAndNothingIsSaved(ByVal warning As String, ByVal ParamArray nameValues() As String)
        Dim page As PageClient = PageClient.SignedIn().LoadDonor(9101).Save(nameValues)
        ' The whole ShowError script call is matched, so the warning text must agree character for
        ' character, including the trailing spaces some rows carry.
        Assert.Contains("ShowError('Warning','" & warning & "');", page.Html)
        Assert.DoesNotContain("ShowSuccess();", page.Html)
        ' A warning alone is not enough: the count proves no screening row was written for the
        ' donor.
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM BB_SCREENING WHERE BST_DONORID = 9101"))
    End Sub

    <Fact>
    Public Sub AGroupAndPolarityPairThatIsNotConfiguredIsNotPermitted()
        ' Finally puts the row back even when an assertion fails; INSERT IGNORE keeps that from
        ' failing if the row is already there.
        Scalar("DELETE FROM BB_BLOODGROUP WHERE BG_Code = 'ANEG'")
        Try
            Dim page As PageClient = PageClient.SignedIn().LoadDonor(9101).Save("DRPBloodPolarity", "Negative")
            Assert.Contains("ShowError('Warning','Selected blood group not permitted');", page.Html)
            Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM BB_SCREENING WHERE BST_DONORID = 9101"))
        Finally
            Scalar("INSERT IGNORE INTO BB_BLOODGROUP VALUES ('ANEG', 'A', 'N')")
        End Try
    End Sub

    ''' <summary>
    ''' Value returns "" for an input with no value and Nothing when the input is missing, so an
    ''' empty expected volume still requires the box to be on the page. At 50 a male gets 350 and at
    ''' 55 gets 450; a female of 44 and a "T" donor get nothing.
    ''' </summary>
    <Theory>
    <InlineData("M", 50, "350")>
    <InlineData("M", 55, "450")>
    <InlineData("F", 45, "350")>
    <InlineData("F", 44, "")>
    <InlineData("T", 60, "")>
    Public Sub TheMaximumBloodVolumeFollowsGenderAndWeight(ByVal sex As String, ByVal weight As Integer, ByVal volume As String)
        AddDonor(9102, sex, weight)
        Assert.Equal(volume, PageClient.SignedIn().LoadDonor(9102).Value("txtBloodVolume"))
    End Sub

    <Theory>
    <InlineData(90, True)>
    <InlineData(91, False)>
    Public Sub ADonorIsBlockedThroughTheLastDayOfTheBleedingGap(ByVal daysAgo As Integer, ByVal blocked As Boolean)
        ' The bleed falls at 14:30 on the day, so the result turns on the day alone: 90 days back
        ' still blocks, 91 does not.
        AddBleed(9101, Date.Today.AddDays(-daysAgo).AddHours(14.5), 90)
        Dim page As PageClient = PageClient.SignedIn().LoadDonor(9101)
        Assert.Equal(blocked, page.Html.Contains("Bleeding blocked since donor"))
        ' Receive updates this same client, so page.Html below holds the save's response, not the
        ' load's.
        page.Save()
        Assert.Equal(blocked, page.Html.Contains("bleeding interval after last blood donate');"))
        Assert.Equal(If(blocked, 0L, 1L), Scalar("SELECT COUNT(*) FROM BB_SCREENING WHERE BST_DONORID = 9101"))
    End Sub

    ''' <summary>The third box is HBsAg among the eight fixed infections, and Chagas in the full list.</summary>
    <Theory>
    <InlineData("TST", "H001", "Y", Nothing)>
    <InlineData("TSL", "C001", "N", "C001")>
    Public Sub InfectionsAreSavedAndLoadedBackByTheBranchSetting(ByVal branch As String, ByVal code As String, ByVal hbsagFlag As String, ByVal codes As String)
        AddDonor(9103, branch:=branch)
        Dim page As PageClient = PageClient.SignedIn(branch).LoadDonor(9103).Save("ChkInfections$2", code)
        Assert.Contains("ShowSuccess();", page.Html)
        Assert.Equal(hbsagFlag, Scalar("SELECT BST_HBSAG FROM BB_SCREENING WHERE BST_DONORID = 9103"))
        ' With no infection rows, GROUP_CONCAT gives NULL, which comes back as DBNull.Value, hence
        ' the Nothing row maps to it.
        Assert.Equal(If(codes, CObj(DBNull.Value)), Scalar("SELECT GROUP_CONCAT(BIC_CODE) FROM BB_SCREENING_INFECTION JOIN BB_SCREENING ON BST_ID = BSI_SCREENID WHERE BST_DONORID = 9103"))
        ' The regex takes the first edit link's name, such as grdCampDetails$ctl02$lnkEdit, and
        ' Click posts it as __EVENTTARGET to reopen the saved screening.
        page.Click(Regex.Match(page.Html, "grdCampDetails\$ctl\d+\$lnkEdit").Value)
        ' Posted names use "$" while element ids use "_", so box 2 is ChkInfections_2.
        Assert.True(page.IsChecked("ChkInfections_2"))
        Assert.False(page.IsChecked("ChkInfections_3"))
    End Sub

    <Theory>
    <InlineData("txtDonorTypeSearch", "Repl")>
    <InlineData("txtDonorIDSearch", "9105")>
    <InlineData("txtLabTechSearch", "Rahul")>
    <InlineData("txtRecStatus", "Not")>
    Public Sub SearchFiltersTheGrid(ByVal box As String, ByVal text As String)
        ' Donor 9101 also has a screening, so Single fails unless the filter leaves only 9105;
        ' cell 2 holds the donor ID.
        AddScreening(9101)
        AddDonor(9105, type:="REP") : AddScreening(9105, "N", "LT02")
        Dim page As PageClient = PageClient.SignedIn().Post(box, text, "btnSearch", "Search")
        Assert.Equal("9105", page.GridRows().Single()(2))
    End Sub

    ''' <summary>
    ''' Only a real date in dd/MM/yyyy converts: empty text, the ISO form and 31 February all return
    ''' False.
    ''' </summary>
    <Theory>
    <InlineData("16/12/2026", True)>
    <InlineData("", False)>
    <InlineData("2026-12-16", False)>
    <InlineData("31/02/2026", False)>
    Public Sub ConvertToDateTakesOnlyRealDatesInTheFormat(ByVal text As String, ByVal converted As Boolean)
        Dim result As Date
        Assert.Equal(converted, New GenFunction().ConvertToDate(text, result, "dd/MM/yyyy"))
        If converted Then Assert.Equal(New Date(2026, 12, 16), result)
    End Sub
End Class
