<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>One test for each job of the Donor Screening page, through the running site.</summary>
Public Class JobTests
    Public Sub New()
        ' xUnit builds a new instance for every test, so each test starts from emptied TST and TSL
        ' branches. The assembly attribute turns off parallel runs because all tests share those
        ' rows.
        ResetBranches()
    End Sub

    Private Shared Function ScreeningCount(ByVal donorId As Integer) As Long
        Return Scalar("SELECT COUNT(*) FROM BB_SCREENING WHERE BST_DONORID = @id", "@id", donorId)
    End Function

    <Fact>
    Public Sub SignInGateSendsAVisitorToSignInAndBack()
        Dim page As New PageClient
        ' This opens the page without signing in, with a query string that must survive the round
        ' trip through sign-in.
        page.Open("/src/DonorScreening.aspx?searchid=0&Mode=N")
        Assert.Equal("/stubs/Login.aspx", page.Url.AbsolutePath)
        page.Post("txtUserCode", "ADMIN", "txtHoCode", "TST", "btnSignIn", "Sign in")
        ' After sign-in, the ReturnUrl brings back the same path and query, and Mode=N reaches
        ' hidMode.
        Assert.Equal("/src/DonorScreening.aspx?searchid=0&Mode=N", page.Url.PathAndQuery)
        Assert.Equal("N", page.Value("hidMode"))
    End Sub

    <Fact>
    Public Sub OpeningThePageBindsListsLimitsGridAndTechnician()
        AddDonor(9001) : AddScreening(9001)
        ' Donor 9002's screening belongs to TSL. The single grid row being 9001 shows that the
        ' grid is limited to one branch.
        AddDonor(9002, branch:="TSL") : AddScreening(9002)
        Dim page As PageClient = PageClient.SignedIn().Open("/src/DonorScreening.aspx")
        Assert.Equal({"*--Select--", "FAM", "REP", "VOL"}, page.Options("cmbDonorType"))
        Assert.Equal({"*--Select--", "A", "AB", "B", "O"}, page.Options("DRPbloodGroups"))
        Assert.Equal({"--Select--", "Positive", "Negative"}, page.Options("DRPBloodPolarity"))
        ' The form builds one checkbox per row of the back/front type and infection master tables:
        ' 10 and 8 here.
        Assert.Equal(10, Regex.Matches(page.Html, "name=""chkBackFrontTypes\$").Count)
        Assert.Equal(8, Regex.Matches(page.Html, "name=""ChkInfections\$").Count)
        Assert.Equal({"45", "12.5", "17", "450.00"}, {page.Value("weightlimit"), page.Value("HBlower"), page.Value("HBupper"), page.Value("hidMWABOVE55BV")})
        ' Column 2 of a grid row holds the donor id.
        Assert.Equal("9001", page.GridRows().Single()(2))
        Assert.Equal({"Anitha Kumar", "LT01"}, {page.Value("txtTechnician"), page.Value("hidTechnician")})
    End Sub

    <Fact>
    Public Sub OpeningWithASearchIdLoadsThatDonor()
        AddDonor(9003, name:="Meera Nair")
        Dim page As PageClient = PageClient.SignedIn(query:="searchid=9003")
        Assert.Equal({"9003", "Meera Nair"}, {page.Value("txtDonorID"), page.Value("txtDonorName")})
    End Sub

    <Fact>
    Public Sub LoadingADonorFillsTheFormAndAnUnknownIdWarns()
        ' A female donor of 50 kg is expected to get 350 as her blood volume.
        AddDonor(9004, "F", 50)
        AddBleed(9004, Date.Today.AddDays(-200), 90, "HBsAg")
        Scalar("INSERT INTO BB_REPLACEMENT (BRP_HOCODE, BRP_DONORID) VALUES ('TST', 9004)")
        Dim page As PageClient = PageClient.SignedIn().LoadDonor(9004)
        Assert.Equal({"*VOL", "*A", "*Positive"}, {page.Options("cmbDonorType").Last(), page.Options("DRPbloodGroups")(1), page.Options("DRPBloodPolarity")(1)})
        Assert.Equal({"05/03/1990", "Female", "50", "350", "10/01/2024", Date.Today.ToString("dd'/'MM'/'yyyy")},
                     {page.Value("txtDOB"), page.Value("txtGender"), page.Value("txtWeight"), page.Value("txtBloodVolume"), page.Value("txtRegDate"), page.Value("txtScreeningDate")})
        ' getAge receives the birth date month-first, while txtDOB shows it day-first.
        Assert.Contains("getAge('03/05/1990','" & Date.Today.ToString("MM'/'dd'/'yyyy") & "');", page.Html)
        Assert.Matches("LBLreplacementText"">ID - \d+<", page.Html)
        ' One bleed is counted, and its non-NULL reject reason makes the page report a rejection.
        Assert.Contains("Bleeded                    : 1 Times", page.Html)
        Assert.Contains("Last Time Bleeding Rejected Due To Infections.", page.Html)

        page.LoadDonor(9999)
        ' An unknown id warns and leaves the donor fields empty rather than keeping the previous
        ' donor.
        Assert.Contains("ShowError('Warning','No Donor found in this ID');", page.Html)
        Assert.Equal("", page.Value("txtDonorName"))
    End Sub

    <Fact>
    Public Sub ADonorInsideTheBleedingIntervalIsBlockedAndNotSaved()
        AddDonor(9005)
        ' A bleed 10 days ago with a 90-day gap puts the donor inside the interval.
        AddBleed(9005, Date.Now.AddDays(-10), 90)
        Dim page As PageClient = PageClient.SignedIn().LoadDonor(9005)
        Assert.Contains("Bleeding blocked since donor does not meet", page.Html)
        Assert.Contains("$('#btnRegistration').attr('disabled', 'disabled');", page.Html)
        Assert.Matches("id=""ChkInfections_0""[^>]*disabled=""disabled""", page.Html)
        page.Save()
        Assert.Contains("ShowError('Warning','Cannot proceed since donor doesn\'t meet The <br>bleeding interval", page.Html)
        ' The refused save must write no screening row.
        Assert.Equal(0, ScreeningCount(9005))
    End Sub

    <Fact>
    Public Sub SavingAScreeningWritesItAndClearsTheForm()
        AddDonor(9006)
        ' With no group stored, the group list starts unselected, so the test has to choose one.
        Scalar("UPDATE BB_DONOR SET DNC_GROUP = NULL WHERE DNC_ID = 9006")
        ' The group's change reloads the polarity list on that postback, so the polarity is chosen after it.
        Dim page As PageClient = PageClient.SignedIn().LoadDonor(9006).Save("DRPbloodGroups", "B")
        page.Save("DRPBloodPolarity", "Negative", "chkBackFrontTypes$2", "BF03", "ChkInfections$2", "H001",
                  "txtSBP", "120", "txtDBP", "80", "txtRemarks", "fit")
        Assert.Contains("ShowSuccess();", page.Html)
        Assert.Equal({"", ""}, {page.Value("txtDonorID"), page.Value("txtHemoglobin")})
        Assert.Equal("9006", page.GridRows().Single()(2))
        ' CONCAT_WS joins the saved screening and the donor's group in one string. The ticked
        ' boxes show as Y, unticked flags as N, and DNC_GROUP is updated to BNEG.
        Assert.Equal("B|N|BNEG|Y|Y|N|Y|450.00|14.00|LT01|120|80|fit|BNEG",
                     Scalar("SELECT CONCAT_WS('|', BST_GROUPNAME, BST_RHTYPE, BST_BLOODGROUP, BST_AC, BST_HBSAG, BST_MINUSA, BST_RECSTATUS," &
                            " BST_MAXBLOODDRAWN, BST_HEMOGLOBIN, BST_LABTECHCODE, BST_SBP, BST_DBP, BST_REMARKS, DNC_GROUP)" &
                            " FROM BB_SCREENING JOIN BB_DONOR ON DNC_ID = BST_DONORID WHERE BST_DONORID = 9006 AND BST_SCREENINGDATE = CURDATE()"))
    End Sub

    <Fact>
    Public Sub ViewRegisteredShowsTheBranchScreenings()
        AddDonor(9007) : AddScreening(9007)
        ' Viewing registered screenings hides the entry form, which is why txtDonorID is absent,
        ' and shows DIV2 and the Add New button.
        Dim page As PageClient = PageClient.SignedIn().Click("btnViewRegistered")
        Assert.Null(page.Value("txtDonorID"))
        Assert.Contains("$('#DIV2').removeClass('disply');", page.Html)
        Assert.NotNull(page.Value("btnAddNew"))
        Assert.Equal("9007", page.GridRows().Single()(2))
    End Sub

    <Fact>
    Public Sub SearchNarrowsTheGridAndWarnsWhenNothingMatches()
        AddDonor(9008, name:="Asha Rao") : AddScreening(9008)
        AddDonor(9009, name:="Binu Das") : AddScreening(9009)
        ' A name prefix narrows the grid to the one matching donor.
        Dim page As PageClient = PageClient.SignedIn().Post("txtDonorNameSearch", "Asha", "btnSearch", "Search")
        Assert.Equal("Asha Rao", page.GridRows().Single()(4))
        page.Post("txtDonorNameSearch", "Nobody", "btnSearch", "Search")
        Assert.Contains("ShowError('Warning','No data exists ');", page.Html)
    End Sub

    <Fact>
    Public Sub ClearingTheSearchEmptiesTheBoxesAndShowsAllAgain()
        AddDonor(9008, name:="Asha Rao") : AddScreening(9008)
        AddDonor(9009, name:="Binu Das") : AddScreening(9009)
        ' The clear button discards the posted search text and returns both screenings.
        Dim page As PageClient = PageClient.SignedIn().Post("txtDonorNameSearch", "Asha", "btnClear", "Clear")
        Assert.Equal("", page.Value("txtDonorNameSearch"))
        Assert.Equal(2, page.GridRows().Count)
    End Sub

    <Fact>
    Public Sub TheGridPagesThroughTheScreenings()
        AddDonor(9010)
        ' Twelve screenings with pages of 10 leave 2 rows on page 2.
        For i As Integer = 1 To 12
            AddScreening(9010)
        Next
        Dim page As PageClient = PageClient.SignedIn()
        Assert.Equal(10, page.GridRows().Count)
        page.Click("grdCampDetails", "__EVENTARGUMENT", "Page$2")
        Assert.Equal(2, page.GridRows().Count)
    End Sub

    <Fact>
    Public Sub EditingAScreeningFillsTheFormAndRewritesThatScreening()
        AddDonor(9011)
        Dim page As PageClient = PageClient.SignedIn().LoadDonor(9011).Save("txtRemarks", "first")
        ' The first save's id is kept so the edit can be checked to rewrite the same row rather
        ' than add one.
        Dim screenId As String = Scalar("SELECT BST_ID FROM BB_SCREENING WHERE BST_DONORID = 9011").ToString()
        page.Click(Regex.Match(page.Html, "grdCampDetails\$ctl\d+\$lnkEdit").Value)
        Assert.Equal({screenId, "9011", "14", "first", "Anitha Kumar"},
                     {page.Value("hidEditval"), page.Value("txtDonorID"), page.Value("txtHemoglobin"), page.Value("txtRemarks"), page.Value("txtTechnician")})
        Assert.Matches("id=""txtDonorID""[^>]*disabled=""disabled""", page.Html)
        page.Save("txtHemoglobin", "15", "txtRemarks", "second")
        Assert.Contains("ShowSuccess();", page.Html)
        ' The single row still has the original id, so the edit ran as an UPDATE.
        Assert.Equal(screenId & "|15.00|second", Scalar("SELECT CONCAT_WS('|', BST_ID, BST_HEMOGLOBIN, BST_REMARKS) FROM BB_SCREENING WHERE BST_DONORID = 9011"))
    End Sub

    <Fact>
    Public Sub ClearingTheFormEmptiesIt()
        AddDonor(9012)
        Dim page As PageClient = PageClient.SignedIn().LoadDonor(9012).Click("btnRegClear")
        Assert.Equal({"", "", ""}, {page.Value("txtDonorID"), page.Value("txtDonorName"), page.Value("txtWeight")})
        Assert.Contains("id=""LBLdonorHistory"">Not Available<", page.Html)
    End Sub

    <Fact>
    Public Sub AddNewGoesBackToAnEmptyEntryForm()
        Dim page As PageClient = PageClient.SignedIn().Click("btnViewRegistered").Click("btnAddNew")
        Assert.Equal("", page.Value("txtDonorID"))
        Assert.Null(page.Value("btnAddNew"))
        Assert.NotNull(page.Value("btnRegistration"))
    End Sub

    <Fact>
    Public Sub ChangingTheBloodGroupReloadsThePolarityList()
        AddDonor(9014)
        Scalar("UPDATE BB_DONOR SET DNC_GROUP = NULL WHERE DNC_ID = 9014")
        ' Posting group and polarity together fails, because the group change reloads the polarity
        ' list and resets it to --Select--.
        Dim page As PageClient = PageClient.SignedIn().LoadDonor(9014).Save("DRPbloodGroups", "B", "DRPBloodPolarity", "Positive")
        Assert.Equal({"*--Select--", "Positive", "Negative"}, page.Options("DRPBloodPolarity"))
        Assert.Contains("ShowError('Warning','Please select polarity');", page.Html)
        Assert.Equal(0, ScreeningCount(9014))
        page.Save("DRPBloodPolarity", "Positive")
        Assert.Contains("ShowSuccess();", page.Html)
        ' The second save, with polarity chosen after the reload, stores BPOS.
        Assert.Equal("BPOS", Scalar("SELECT BST_BLOODGROUP FROM BB_SCREENING WHERE BST_DONORID = 9014"))
    End Sub

    <Fact>
    Public Sub ModeNHidesTheStatusColumnAndSavesNoRecommendation()
        AddDonor(9015) : AddScreening(9015)
        Dim page As PageClient = PageClient.SignedIn(query:="searchid=0&Mode=N")
        ' In mode N each grid row has 14 cells, without the status column.
        Assert.Equal(14, page.GridRows().Single().Length)
        page.LoadDonor(9015).Save("txtBloodVolume", "", "DRPstatus", "N", "txtReason", "")
        Assert.Contains("ShowSuccess();", page.Html)
        ' Hemoglobin 14 matches both screenings, so ORDER BY BST_ID DESC picks the new one.
        ' "|0.00|" shows an empty status and reason and a blank volume stored as 0.
        Assert.Equal("|0.00|", Scalar("SELECT CONCAT_WS('|', BST_RECSTATUS, BST_MAXBLOODDRAWN, BST_REASON) FROM BB_SCREENING WHERE BST_DONORID = 9015 AND BST_HEMOGLOBIN = 14 ORDER BY BST_ID DESC LIMIT 1"))
    End Sub
End Class
