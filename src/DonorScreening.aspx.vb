' Drives a blood-bank donor screening page: it loads a donor by ID with their replacement,
' screening and bleeding history, records a technician's screening results, and lists past
' screenings in a pageable grid. On the first request Page_Load calls InitializeInfo to fill every
' list and the grid, then clear resets the form. Later postbacks are steered by hidden fields.
' hidMode ("N" or "O") hides status-related data, hdnparam picks fixed infection columns or a list
' of infection codes, and hidEditval holds the screening being edited, with 0 meaning a new one.
' Saving runs validateData, re-checks the bleeding interval, builds a screening DTO and passes it
' to BloodBankBLL.InsertScreeningTestInfo. Most feedback and enabling of fields reaches the
' browser as jQuery snippets queued through RunScript.
Imports System.Data.SqlClient
Imports System.Exception
Imports System.Web.UI.WebControls
Imports Cylaza.Sysatro.CAS.Domain
Imports Cylaza.Sysatro.CAS.Core
Imports System.Globalization

Partial Class BloodBank_DonorScreening
    Inherits System.Web.UI.Page
    Dim QueryUpdateMode As Boolean = False
    ''' <summary>
    ''' Shared helper used for the session check and for logging in loadBloodPolarity; the other
    ''' methods create their own GenFunction instances.
    ''' </summary>
    Dim _genfun As New GenFunction
    ''' <summary>
    ''' Runs on every request. It sets the mode, queues ChangeMadatory first and mustDoFunctions
    ''' last, and does the one-time setup only on the first GET.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Only the exact query value "N" selects N mode; a missing or different value gives "O".
        ' hidMode is rewritten this way on postbacks too, so the query string decides the mode on
        ' every request, not the posted hidden value.
        If IsNothing(Request("Mode")) = False And Request("Mode") = "N" Then
            hidMode.Value = Request("Mode")
        Else
            hidMode.Value = "O"
        End If
        RunScript("ChangeMadatory();", True)
        ' Order matters here: InitializeInfo must bind the dropdowns before clear() selects index
        ' 0 in them, and clear() must run before the donor is loaded from searchid.
        If (Page.IsPostBack = False) Then
            InitializeInfo()
            _genfun.CheckSession()
            clear()
            ' clear() runs first so the donor loaded from searchid is not wiped. A zero or
            ' non-numeric or missing searchid loads nothing.
            If Val(Trim(Request("searchid"))) > 0 Then
                ' Val keeps only the leading number, so a searchid of "42abc" fills the box with
                ' 42 and loads donor 42.
                txtDonorID.Value = Val(Request("searchid").Trim)
                GetDonorDetails(Val(Request("searchid").Trim))
            End If


            Dim objLabTech As New DataTable
            Dim dalBloodBank As New BloodBankBLL


            ' The default technician for the signed-in user is looked up after GetDonorDetails,
            ' whose clear(0) blanks txtTechnician, so the default survives. hidTechnician carries
            ' the code that a save sends as LabTech, while the text box shows the description.
            objLabTech = dalBloodBank.GetDefaultLabTechnician(Trim(Session("UserCode")))
            If objLabTech.Rows.Count > 0 Then
                txtTechnician.Value = Trim(objLabTech.Rows(0)("LTC_DESC"))
                txtTechnician.Attributes.Add("data-Name", Trim(objLabTech.Rows(0)("LTC_DESC")))
                hidTechnician.Value = Trim(objLabTech.Rows(0)("LT_CODE"))
                hidtechn.Value = Trim(objLabTech.Rows(0)("LTC_DESC"))
                hidtechncode.Value = Trim(objLabTech.Rows(0)("LT_CODE"))


            End If


        End If
        ' Queued after every other script on this request, on postbacks as well as the first load.
        RunScript("mustDoFunctions();", True)


    End Sub


    ''' <summary>
    ''' Queues a client script through ScriptManager, so it also reaches the page on partial
    ''' postbacks. With addScriptTag True the code is wrapped in a jQuery document-ready handler so
    ''' it runs after the DOM exists; with False it runs where the block is emitted.
    ''' </summary>
    Private Sub RunScript(Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag = True Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ' RegisterClientScriptBlock ignores a second block with the same type and key. The key
        ' therefore joins the current time to the second (yyyyMMddHHmmss) with a fresh Rnd value,
        ' giving the many calls made in one request distinct keys.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") + CStr(Rnd(1500)), Script, True)
    End Sub


    ''' <summary>
    ''' Fills the blood group dropdown with group names only. Polarity is chosen separately in
    ''' DRPBloodPolarity and joined to the name in validateData.
    ''' </summary>
    Sub loadBloodGroups()

        Dim dalBloodBank As New BloodBankBLL
        Dim dt As New DataTable
        Dim dv As New DataView
        dt = dalBloodBank.GetBloodGroups("", "")
        ' ToTable(True, "BGC_NAME") keeps one row per distinct name, so a name found on several
        ' rows is listed only once.
        dt = dt.DefaultView.ToTable(True, "BGC_NAME")
        dv = dt.DefaultView
        dv.Sort = "BGC_NAME asc"
        DRPbloodGroups.Items.Clear()
        DRPbloodGroups.DataSource = dv
        DRPbloodGroups.DataTextField = "BGC_NAME"
        DRPbloodGroups.DataValueField = "BGC_NAME"
        DRPbloodGroups.DataBind()
        ' The "--Select--" entry at index 0 is what validateData and the save treat as no group
        ' chosen.
        DRPbloodGroups.Items.Insert(0, "--Select--")
    End Sub


    ''' <summary>
    ''' Resets the entry form. With checkVal above 0 (the default 1) it also blanks the donor
    ''' identity fields. With 0 it keeps them and resets only the screening inputs, which
    ''' GetDonorDetails needs after filling the donor.
    ''' </summary>
    Sub clear(Optional ByVal checkVal As Integer = 1)
        If checkVal > 0 Then
            cmbDonorType.SelectedIndex = 0
            txtDonorID.Value = ""
            txtDonorName.Value = ""
            txtDOB.Value = ""

            txtWeight.Value = ""
            txtRegDate.Value = ""
            txtAge.Value = ""
            DRPbloodGroups.SelectedIndex = 0

            txtBloodVolume.Value = ""
            txtGender.Value = ""
        End If

        txtHemoglobin.Value = ""
        makeInfectionChecksOff()
        makeBackFrontTypesChecksOff()
        DRPstatus.SelectedIndex = 0
        txtReason.Value = ""
        txtTechnician.Value = ""
        txtRemarks.Value = ""
        ' 0 makes the next save insert a new screening; setGridViewSelectedRowData sets a
        ' screening ID here for an update.
        hidEditval.Value = 0

        txtDBP.Value = ""
        txtSBP.Value = ""
        txtTemp.Value = ""
        txtpulse.Value = ""
        txtReactions.Value = ""
        ChkRections.Checked = False
        ' The hemoglobin limits and blood volume values in the hidden fields are read again from
        ' the database on each reset.
        setHemoValues()
        LBLdonorHistory.Text = "Not Available"
        LBLreplacementText.Text = "Not Available"

        ' Undoes the locking that setGridViewSelectedRowData applies when a grid row is opened for
        ' editing.
        txtDonorName.Attributes.Remove("disabled")
        txtDonorID.Attributes.Remove("disabled")
        cmbDonorType.Attributes.Remove("disabled")

        RunScript("$('#btnRegistration').removeAttr('disabled');", True)


    End Sub
    ''' <summary>
    ''' Unchecks every infection item; the items themselves stay bound.
    ''' </summary>
    Sub makeInfectionChecksOff()
        For chkCount = 0 To ChkInfections.Items.Count - 1
            ChkInfections.Items(chkCount).Selected = False
        Next
    End Sub
    ''' <summary>
    ''' Unchecks every back/front typing item, keeping the bound items.
    ''' </summary>
    Sub makeBackFrontTypesChecksOff()
        For chkCount = 0 To chkBackFrontTypes.Items.Count - 1
            chkBackFrontTypes.Items(chkCount).Selected = False
        Next
    End Sub
    ''' <summary>
    ''' Binds all lookup lists and the screening grid for the session's HoCode. Any exception is
    ''' logged and not rethrown, so the page still renders with whatever was bound before the
    ''' failure.
    ''' </summary>
    Sub InitializeInfo()
        Try

            loadBloodDonorTypes()
            loadBloodGroups()
            loadBloodPolarity()
            loadBloodBackFrontTypes()
            ' LoadParamInfection must run before loadBloodInfections, because loadBloodInfections
            ' reads the hdnparam value it sets.
            LoadParamInfection()
            loadBloodInfections()
            txtDonorID.Focus()
            loadWeightAndHb()

            Dim dalBloodBank As New BloodBankBLL
            Dim iCount As Integer
            ' A hidden height above 1 overrides the grid page size; a value of 0 or 1, or a blank
            ' one, keeps the size from the markup.
            If Val(hidHeight.Value) > 1 Then
                grdCampDetails.PageSize = Val(hidHeight.Value)
            End If
            ' Empty filter arguments list every screening for the session's HoCode;
            ' btnSearch_Click passes real filters to the same call.
            grdCampDetails.DataSource = dalBloodBank.GetScreenedInfo("", "", "", "", "", "", "", "", Trim(Session("HoCode")))
            grdCampDetails.DataBind()

            ' Column 13 is shown in O mode and hidden in N mode. The loop touches the header each
            ' pass, so with no rows the header is left as it was.
            For iCount = 0 To grdCampDetails.Rows.Count - 1
                If hidMode.Value <> "N" Then
                    grdCampDetails.Rows(iCount).Cells(13).Visible = True
                    grdCampDetails.HeaderRow.Cells(13).Visible = True
                Else
                    grdCampDetails.Rows(iCount).Cells(13).Visible = False
                    grdCampDetails.HeaderRow.Cells(13).Visible = False
                End If
            Next


        Catch ex As Exception

            ''---------Log Error--------------------
            Dim objGenFunction As New GenFunction
            objGenFunction.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the minimum weight and the hemoglobin bounds from the parameter settings into hidden
    ''' fields; validateData compares the entered weight against weightlimit.
    ''' </summary>
    Private Sub loadWeightAndHb()
        Dim objDAl As Cylaza.Sysatro.CAS.Domain.BloodBankBLL = New Cylaza.Sysatro.CAS.Domain.BloodBankBLL()
        Dim objCoreDto As Cylaza.Sysatro.CAS.Core.BloodBankParamSetingDTO = New Cylaza.Sysatro.CAS.Core.BloodBankParamSetingDTO()
        objCoreDto = objDAl.GetBloodBankParaMeterSettings(Trim(Session("HoCode")))
        With objCoreDto
            weightlimit.Value = .MinWeight
            HBlower.Value = .HaemoLower
            HBupper.Value = .HaemoUpper
        End With
    End Sub


    ''' <summary>
    ''' Stores the trimmed infection-type setting in hdnparam. "N" selects eight fixed infection
    ''' columns on the DTO; any other value sends the selected infection codes as a list.
    ''' </summary>
    Private Sub LoadParamInfection()
        Dim objDAl As Cylaza.Sysatro.CAS.Domain.BloodBankBLL = New Cylaza.Sysatro.CAS.Domain.BloodBankBLL()
        Dim objCoreDto As Cylaza.Sysatro.CAS.Core.BloodBankParamSetingDTO = New Cylaza.Sysatro.CAS.Core.BloodBankParamSetingDTO()
        objCoreDto = objDAl.GetBloodBankParaMeterSettings(Trim(Session("HoCode")))
        hdnparam.Value = objCoreDto.Infectionstypes.Trim()

    End Sub

    ''' <summary>
    ''' Moves the grid to the requested page and rebinds it with empty filters and the session's
    ''' HoCode. It re-applies the page size and the column 13 visibility, because a rebind recreates
    ''' the rows.
    ''' </summary>
    Protected Sub grdCampDetails_PageIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grdCampDetails.PageIndexChanging
        Try
            grdCampDetails.PageIndex = e.NewPageIndex
            Dim dalBloodBank As New BloodBankBLL
            Dim iCount As Integer
            If Val(hidHeight.Value) > 1 Then
                grdCampDetails.PageSize = Val(hidHeight.Value)
            End If
            ' Switches the client tabs to the grid tab so the user stays on the list after paging.
            RunScript("$('#LiOne').removeClass('active');" & _
                                     "$('#LiTwo').addClass('active');", True)
            RunScript("$('#tab_5_contents').removeClass('tab_contents_active');" & _
                  "$('#tab_grid_contents').addClass('tab_contents_active');", True)

            grdCampDetails.DataSource = dalBloodBank.GetScreenedInfo("", "", "", "", "", "", "", "", Trim(Session("HoCode")))
            grdCampDetails.DataBind()

            For iCount = 0 To grdCampDetails.Rows.Count - 1
                If hidMode.Value <> "N" Then
                    grdCampDetails.Rows(iCount).Cells(13).Visible = True
                    grdCampDetails.HeaderRow.Cells(13).Visible = True
                Else
                    grdCampDetails.Rows(iCount).Cells(13).Visible = False
                    grdCampDetails.HeaderRow.Cells(13).Visible = False
                End If
            Next

        Catch ex As Exception
            ''---------Log Error--------------------
            Dim objGenFunction As New GenFunction
            objGenFunction.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Hides the entry form, shows the grid panel and swaps the buttons, then rebinds everything
    ''' through InitializeInfo. Any exception here is dropped without a message.
    ''' </summary>
    Protected Sub btnViewRegistered_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewRegistered.ServerClick

        Try
            PRLeftDiv.Visible = False
            RunScript("$('#DIV2').removeClass('disply');", True)
            btnAddNew.Visible = True
            btnViewRegistered.Visible = False
            btnRegistration.Visible = False
            InitializeInfo()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens a screening for editing. CommandArgument carries the screening ID, and only values
    ''' above 0 are handled.
    ''' </summary>
    Protected Sub grdCampDetails_RowCommand(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles grdCampDetails.RowCommand
        Try

            If e.CommandName = "EditItem" Then

                If Val(e.CommandArgument) > 0 Then
                    ' The form is reset and the lists rebound before the row is loaded, because
                    ' setGridViewSelectedRowData selects checklist items by position and needs the
                    ' freshly bound order.
                    clear()
                    InitializeInfo()
                    PRLeftDiv.Visible = True
                    RunScript("$('#DIV2').addClass('disply')", True)
                    btnAddNew.Visible = False
                    btnRegistration.Visible = True
                    setGridViewSelectedRowData(e.CommandArgument)
                    RunScript("$('#LiTwo').removeClass('active');" & _
                                "$('#LiOne').addClass('active');", True)
                    RunScript("$('#tab_grid_contents').removeClass('tab_contents_active');" & _
                  "$('#tab_5_contents').addClass('tab_contents_active');", True)
                End If
            End If

        Catch ex As Exception
            ''---------Log Error--------------------
            Dim objGenFunction As New GenFunction
            objGenFunction.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Copies the hemoglobin limits and three blood volume values from the first row into hidden
    ''' fields. A DBNull column becomes 0, and an empty result leaves the fields as they were.
    ''' </summary>
    Sub setHemoValues()
        Try
            Dim objBloodOpToDal As New BloodBankBLL
            Dim dt As New DataTable
            dt = objBloodOpToDal.GetHemoUpperLowerLimit()
            If (dt.Rows.Count > 0) Then
                hidHemoLowerLimit.Value = IIf(IsDBNull(dt.Rows(0)("HemoLowerLimit")), 0, dt.Rows(0)("HemoLowerLimit"))
                hidHemoUpperLimit.Value = IIf(IsDBNull(dt.Rows(0)("HemoUpperLimit")), 0, dt.Rows(0)("HemoUpperLimit"))
                hidMW45TO55BV.Value = IIf(IsDBNull(dt.Rows(0)("MW45TO55BV")), 0, dt.Rows(0)("MW45TO55BV"))
                hidMWABOVE55BV.Value = IIf(IsDBNull(dt.Rows(0)("MWABOVE55BV")), 0, dt.Rows(0)("MWABOVE55BV"))
                hidFWABOVE45BV.Value = IIf(IsDBNull(dt.Rows(0)("FWABOVE45BV")), 0, dt.Rows(0)("FWABOVE45BV"))

            End If
        Catch ex As Exception
            ''---------Log Error--------------------
            Dim objGenFunction As New GenFunction
            objGenFunction.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Binds donor types with the name as text and the code as value, sorted by name.
    ''' GetDonorDetails selects by code, and the inserted "--Select--" item has that text as its
    ''' value too.
    ''' </summary>
    Sub loadBloodDonorTypes()
        Dim dalBloodBank As New BloodBankBLL
        Dim dt As New DataTable
        Dim dv As New DataView
        dt = dalBloodBank.GetBloodDonorTypes()
        dv = dt.DefaultView
        dv.Sort = "BDTC_Name asc"
        cmbDonorType.Items.Clear()
        cmbDonorType.DataSource = dv
        cmbDonorType.DataTextField = "BDTC_Name"
        cmbDonorType.DataValueField = "BDTC_Code"
        cmbDonorType.DataBind()
        cmbDonorType.Items.Insert(0, "--Select--")
    End Sub
    Sub loadBloodComponents()
        Dim dalBloodBank As New BloodBankBLL
        Dim dt As New DataTable
        Dim dv As New DataView
        dt = dalBloodBank.GetBloodComponents()
        dv = dt.DefaultView
        dv.Sort = "COMPNTNAME asc"

    End Sub
    ''' <summary>
    ''' Binds the infection checklist sorted by name. When hdnparam is "N" only the eight listed
    ''' codes are kept; otherwise every infection returned is shown.
    ''' </summary>
    Sub loadBloodInfections()
        Dim dalBloodBank As New BloodBankBLL
        Dim dt As New DataTable
        Dim dv As New DataView

        Dim results As New DataTable

        dt = dalBloodBank.GetBloodInfections()
        If dt.Rows.Count > 0 Then

            If (hdnparam.Value.Trim() = "N") Then
                ' CopyToDataTable throws when no row matches. In that case none of the eight codes
                ' exist, and the exception reaches InitializeInfo's catch.
                results = dt.Select("[BIC_CODE] IN ('H003','A001','H001','H002','B001','I001','M001','V001')").CopyToDataTable()
                dv = results.DefaultView
            Else
                dv = dt.DefaultView
            End If
        End If
        ' Sorting by name fixes item positions. The "N" branch of setGridViewSelectedRowData maps
        ' indexes 0 to 7 to fixed columns and relies on this order, while the save matches items
        ' by their text.
        dv.Sort = "BIC_Name asc"
        ChkInfections.Items.Clear()
        ChkInfections.DataSource = dv
        ChkInfections.DataTextField = "BIC_Name"
        ChkInfections.DataValueField = "BIC_Code"
        ChkInfections.DataBind()
    End Sub

    ''' <summary>
    ''' Binds the back/front typing checklist sorted by name. setGridViewSelectedRowData selects
    ''' items 0 to 9 by position, so it depends on this sort giving -A, -AB, AC, Anti H, -B, BC, -D,
    ''' Lectin, OC, SC. The save maps items by text instead.
    ''' </summary>
    Sub loadBloodBackFrontTypes()
        Dim dalBloodBank As New BloodBankBLL
        Dim dt As New DataTable
        Dim dv As New DataView
        dt = dalBloodBank.GetBloodBackFrontTypes()
        dv = dt.DefaultView
        dv.Sort = "BBFD_name asc"
        chkBackFrontTypes.Items.Clear()
        chkBackFrontTypes.DataSource = dv
        chkBackFrontTypes.DataTextField = "BBFD_name"
        chkBackFrontTypes.DataValueField = "BBFD_code"
        chkBackFrontTypes.DataBind()
    End Sub

    ''' <summary>
    ''' Loads a donor for screening. It fills the identity, blood group, polarity, weight and blood
    ''' volume, asks the client for the age, and resets the screening inputs. It then builds the
    ''' history label and may block screening when the bleeding interval has not passed. An unknown
    ''' ID clears the whole form and shows a warning.
    ''' </summary>
    Sub GetDonorDetails(DonorID As Int32)
        Dim dalBloodBank As New BloodBankBLL
        Dim dt As New DataTable
        Dim dt1 As New DataTable
        Dim dv As New DataView
        Dim genFun As New GenFunction
        dt = dalBloodBank.GetDonorDetailsWithID(DonorID, Trim(Session("HoCode")))
        If dt.Rows.Count > 0 Then
            loadBloodPolarity()
            cmbDonorType.SelectedValue = dt.Rows(0)("DNC_DONORTYPE")
            txtDonorName.Value = dt.Rows(0)("Donor")
            txtDOB.Value = dt.Rows(0)("DOB")

            ' Gender codes M, F and T map to display words. A null or any other code leaves the
            ' box blank, and a blank gender gives no blood volume below.
            If Not IsDBNull(dt.Rows(0)("DNC_SEX")) AndAlso dt.Rows(0)("DNC_SEX") = "M" Then
                txtGender.Value = "Male"
            ElseIf Not IsDBNull(dt.Rows(0)("DNC_SEX")) AndAlso dt.Rows(0)("DNC_SEX") = "F" Then
                txtGender.Value = "Female"
            ElseIf Not IsDBNull(dt.Rows(0)("DNC_SEX")) AndAlso dt.Rows(0)("DNC_SEX") = "T" Then
                txtGender.Value = "Transgender"
            Else
                txtGender.Value = ""
            End If

            If Not IsDBNull(dt.Rows(0)("BGC_RHTYPE")) Then
                DRPBloodPolarity.SelectedValue = dt.Rows(0)("Polarity")
                If (IsDBNull(dt.Rows(0)("BGC_RHTYPE"))) Then
                    loadBloodPolarity()
                End If
            End If

            ' Rebinding resets the polarity list to "--Select--". The polarity the donor ends with
            ' therefore comes from the DNC_GROUP lookup below, which sets it only when that row's
            ' BGC_RHTYPE is P or N.
            loadBloodPolarity()

            If Not IsDBNull(dt.Rows(0)("BGC_NAME")) Then
                DRPbloodGroups.SelectedValue = dt.Rows(0)("BGC_NAME")
                If (IsDBNull(dt.Rows(0)("BGC_RHTYPE"))) Then
                    loadBloodPolarity()
                End If
            Else
                DRPbloodGroups.SelectedIndex = 0
            End If
            ' The donor's group code is looked up in the full blood groups table. When it is
            ' found, that row's name and RH type replace whatever was chosen from BGC_NAME above.
            If (DRPbloodGroups.SelectedIndex >= 0 AndAlso Not IsDBNull(dt.Rows(0)("DNC_GROUP"))) Then
                dt1 = dalBloodBank.GetBloodGroups("", "")
                If dt1.Select("BG_Code='" & dt.Rows(0)("DNC_GROUP") & "'").Count > 0 Then
                    dt1 = dt1.Select("BG_Code='" & dt.Rows(0)("DNC_GROUP") & "'").CopyToDataTable()
                    If Not IsDBNull(dt1.Rows(0)("BGC_NAME")) Then
                        DRPbloodGroups.SelectedValue = dt1.Rows(0)("BGC_NAME")
                        ' Called directly because setting SelectedValue in code raises no event;
                        ' the handler rebinds the polarity list for the new group.
                        DRPbloodGroups_Change(Me, System.EventArgs.Empty)
                    End If
                    loadBloodPolarity()
                    If Not IsDBNull(dt1.Rows(0)("BGC_RHTYPE")) Then
                        ' The values "Positive" and "Negative" must exist as aliases in the
                        ' polarity list. For example, an RH type of "N" selects "Negative", and
                        ' validateData later turns that back into "N".
                        If (dt1.Rows(0)("BGC_RHTYPE") = "P") Then
                            DRPBloodPolarity.SelectedValue = "Positive"
                        ElseIf (dt1.Rows(0)("BGC_RHTYPE") = "N") Then
                            DRPBloodPolarity.SelectedValue = "Negative"
                        End If

                    End If
                End If
            End If

            ' Fires the client-side change handler of the group dropdown, which setting the value
            ' on the server does not do.
            RunScript("$('#DRPbloodGroups').trigger('change');", True)
            ' Val keeps the numeric part, so a stored weight of "62.5" shows as 62.5 and drives
            ' the blood volume choice below.
            txtWeight.Value = Val(dt.Rows(0)("DNC_WEIGHT"))


            Dim objCoreDto As Cylaza.Sysatro.CAS.Core.BloodBankParamSetingDTO = New Cylaza.Sysatro.CAS.Core.BloodBankParamSetingDTO()
            objCoreDto = dalBloodBank.GetBloodBankParaMeterSettings(Trim(Session("HoCode")))

            ' Blood volume comes from the parameter settings by gender and weight. For example, a
            ' 50 kg male gets the 45–55 value, a 55 kg male gets the above-55 value, a 45 kg
            ' female gets the female value, and a 44 kg female or a donor of any other gender gets
            ' a blank.
            If (txtGender.Value = "Male" And (Val(txtWeight.Value) >= 45 And Val(txtWeight.Value) < 55)) Then
                txtBloodVolume.Value = objCoreDto.MaleWeigthBetwee45and55
            ElseIf (txtGender.Value = "Male" And Val(txtWeight.Value) >= 55) Then
                txtBloodVolume.Value = objCoreDto.MaleWeigthAbove55
            ElseIf (txtGender.Value = "Female" And Val(txtWeight.Value) >= 45) Then
                txtBloodVolume.Value = objCoreDto.FemaleWeigthAbove45
            Else
                txtBloodVolume.Value = ""
            End If


            txtRegDate.Value = dt.Rows(0)("RegDate")
            Dim ddate As DateTime
            ' The DOB is read day-first under en-GB and sent to getAge month-first. For example,
            ' 05/03 in the stored value is read as 5 March and passed as 03/05 with the year;
            ' today is passed in the same form.
            Dim myDtFI As IFormatProvider = CultureInfo.CreateSpecificCulture("en-GB").DateTimeFormat
            Dim datetobeconverted As String

            datetobeconverted = String.Format("{0}", dt.Rows(0)("DOB"))

            ddate = System.Convert.ToDateTime(datetobeconverted, myDtFI)
            RunScript("getAge(" & "'" & Format(ddate, "MM/dd/yyyy") & "'" & "," & "'" & Format(DateTime.Today(), "MM/dd/yyyy") & "'" & ");", True)

            dt1 = dalBloodBank.GetBloodGroups("", "")

            ' Resets only the screening fields. This blanks txtTechnician, zeroes hidEditval and
            ' sets both history labels to "Not Available" before they are rebuilt below.
            clear(0)
            ' Today in dd/MM/yyyy, the same format the save parses the screening date with.
            txtScreeningDate.Value = genFun.GetDateString(Date.Today, "dd/MM/yyyy")
            txtHemoglobin.Focus()

            'Donar Replacements
            Dim dtReplacementHistory As New DataTable
            dtReplacementHistory = dalBloodBank.DonorReplacementHistory(DonorID.ToString, Trim(Session("HoCode")))
            If dtReplacementHistory.Rows.Count > 0 Then
                ' Only the first row is shown, with "Id -" rewritten as "ID -".
                LBLreplacementText.Text = dtReplacementHistory.Rows(0)("Replacement").ToString.Replace("Id -", "ID -")
            End If

            'Donating History
            Dim dtScreeningHistory As New DataTable
            dtScreeningHistory = dalBloodBank.DonorScreenedHistory(DonorID.ToString, Trim(Session("HoCode")))
            ' The label starts empty so that the screening, bleeding and rejection sections can
            ' append to it in turn. If nothing is appended, it is set back to "Not Available"
            ' further down.
            LBLdonorHistory.Text = ""
            If dtScreeningHistory.Rows.Count > 0 And dtScreeningHistory.Rows(0)("Screenings") > 0 Then
                LBLdonorHistory.Text &= "Screened           : " & dtScreeningHistory.Rows(0)("Screenings").ToString & " Times <br /> <br />"
                LBLdonorHistory.Text &= "Last Screened Date: " & Format(dtScreeningHistory.Rows(0)("LastScreening"), "dd/MM/yyyy hh:mm tt") & "<br /> <br />"
            End If

            'Donor Bleeding History
            Dim dtBleeding As New DataTable
            dtBleeding = dalBloodBank.DonorBleededHistory(DonorID.ToString, Trim(Session("HoCode")))
            ' The next advised date is the last bleeding plus BTN_BLEEDGAP days and keeps its time
            ' of day. For example, a bleeding at 10:30 with a 90-day gap gives 10:30 on day 90. On
            ' that day Now.Date is midnight, which is earlier, so the donor stays blocked until
            ' the day after.
            If (dtBleeding.Rows.Count > 0 AndAlso dtBleeding.Rows(0)("Bleeded") > 0) Then
                Dim iBleedGap As Integer = dtBleeding.Rows(0)("BTN_BLEEDGAP")
                Dim dLastBleeded As Date = dtBleeding.Rows(0)("LastBleeded")
                Dim dNextAdviedBleeding As Date = DateAdd(DateInterval.Day, iBleedGap, dLastBleeded)
                LBLdonorHistory.Text &= "Bleeded                    : " & dtBleeding.Rows(0)("Bleeded").ToString & " Times <br /> <br />"
                LBLdonorHistory.Text &= "Last Bleeded Date          : " & genFun.GetDateString(dtBleeding.Rows(0)("LastBleeded"), "dd/MM/yyyy hh:mm tt") & "<br /> <br />"
                LBLdonorHistory.Text &= "Next Adviced Bleeding Date : From " & genFun.GetDateString(dNextAdviedBleeding, "dd/MM/yyyy hh:mm tt") & "<br /> <br />"
                ' While blocked, the save button and the screening inputs are disabled on the
                ' client and the two checklists on the server, and an orange status note is added.
                If DateTime.Now.Date < dNextAdviedBleeding Then
                    'bleeding interval
                    RunScript("ShowError('Warning','Cannot proceed since donor doesn\'t meet The <br>bleeding interval after last blood donate');", True)
                    RunScript("$('#btnRegistration').attr('disabled', 'disabled');", True)

                    RunScript("$('#txtBloodVolume').attr('disabled', 'disabled');", True)
                    RunScript("$('#txtHemoglobin').attr('disabled', 'disabled');", True)
                    ChkInfections.Enabled = False
                    chkBackFrontTypes.Enabled = False
                    RunScript("$('#DRPstatus').attr('disabled', 'disabled');", True)
                    RunScript("$('#txtTechnician').attr('disabled', 'disabled');", True)
                    RunScript("$('#txtScreeningDate').attr('disabled', 'disabled');", True)
                    RunScript("$('#txtRemarks').attr('disabled', 'disabled');", True)

                    LBLdonorHistory.Text &= "<span style='background: #F9A545;padding: 5px;display: inline-block;color: black;text-align: center;border-radius: 25px;'>Current Status             : Bleeding blocked since donor does not meet The <br>bleeding interval after last blood donate</span><br /> <br />"
                    ' Leaving here skips the rejection note and the re-enabling of the checklists
                    ' at the end, so both checklists stay disabled for a blocked donor.
                    Exit Sub
                Else
                    ' Re-enables inputs that a previously loaded, blocked donor may have left
                    ' disabled on this page.
                    RunScript("$('#btnRegistration').removeAttr('disabled');", True)
                    RunScript("$('#txtBloodVolume').removeAttr('disabled');", True)
                    RunScript("$('#txtHemoglobin').removeAttr('disabled');", True)

                    ChkInfections.Enabled = True
                    chkBackFrontTypes.Enabled = True
                    RunScript("$('#DRPstatus').removeAttr('disabled');", True)
                    RunScript("$('#txtTechnician').removeAttr('disabled');", True)
                    RunScript("$('#txtScreeningDate').removeAttr('disabled');", True)
                    RunScript("$('#txtRemarks').removeAttr('disabled');", True)
                End If

            End If


            'Donor rejection
            Dim dtBloodRejected As New DataTable
            Dim dtLastBleedDonated As New DataTable
            dtBloodRejected = dalBloodBank.DonorLastRejection(DonorID.ToString, Trim(Session("HoCode")))
            If dtBloodRejected.Rows.Count > 0 Then
                ' Any rejection text other than "NOTHING" (trimmed, ignoring case) adds a red note
                ' about the last rejection.
                If (dtBloodRejected.Rows(0)("RejectedText").ToString.Trim.ToUpper <> "Nothing".ToUpper) Then

                    LBLdonorHistory.Text &= "<font color='red'>Last Time Bleeding Rejected Due To Infections.</font><br /> <br />"
                End If


            End If

            If (LBLdonorHistory.Text.Trim.Length <= 0) Then
                LBLdonorHistory.Text = "Not Available"
            End If



            ' Every path that reaches here ends with both checklists enabled, including donors
            ' with no bleeding history.
            ChkInfections.Enabled = True
            chkBackFrontTypes.Enabled = True

        Else

            ' An unknown ID wipes the whole form, identity included, and the warning is queued
            ' without the document-ready wrapper.
            clear()
            RunScript("ShowError('Warning','No Donor found in this ID');", False)
        End If
    End Sub

    Protected Sub btnDonorLoad_Click(sender As Object, e As EventArgs) Handles btnDonorLoad.Click
        ' A non-numeric box gives Val 0, which goes to the not-found branch unless a donor with ID
        ' 0 exists.
        GetDonorDetails(Val(txtDonorID.Value.Trim))
    End Sub

    ''' <summary>
    ''' Saves a screening. validateData returns True when the input is invalid and also supplies the
    ''' blood group code. The bleeding interval is checked again here because GetDonorDetails only
    ''' disables the button on the client.
    ''' </summary>
    Protected Sub btnRegistration_ServerClick(sender As Object, e As EventArgs) Handles btnRegistration.ServerClick
        Dim sBloodGroup As String = ""
        If (validateData(sBloodGroup)) Then
            Exit Sub
        End If
        Try
            If IsWithinBleedingInterval(Val(txtDonorID.Value.Trim)) Then
                'bleeding interval
                RunScript("ShowError('Warning','Cannot proceed since donor doesn\'t meet The <br>bleeding interval after last blood donate');", True)
                RunScript("$('#btnRegistration').attr('disabled', 'disabled');", True)
                Exit Sub
            End If
            Dim IBloodScreeningTestDto As Cylaza.Sysatro.CAS.Core.BloodBankScreeningTestDto = New Cylaza.Sysatro.CAS.Core.BloodBankScreeningTestDto()

            Dim IBloodInfectionDTO As Cylaza.Sysatro.CAS.Core.BloodInfectionDTO = New Cylaza.Sysatro.CAS.Core.BloodInfectionDTO()
            Dim lstBloodInfectionDTO As List(Of Cylaza.Sysatro.CAS.Core.BloodInfectionDTO) = New List(Of Cylaza.Sysatro.CAS.Core.BloodInfectionDTO)
            Dim genFun As New GenFunction
            Dim dalBloodBank As New BloodBankBLL
            Dim bRes As Boolean
            IBloodScreeningTestDto.ScreeningCode = Nothing
            IBloodScreeningTestDto.DonorID = Trim(txtDonorID.Value)
            ' Neither group nor polarity chosen sends no group at all. A group alone sends only
            ' its name. Both chosen send the name, P or N, and the code from validateData. A
            ' polarity without a group matches no branch and leaves the DTO's group fields as they
            ' are, though validateData rejects that case first.
            If DRPbloodGroups.SelectedIndex = 0 AndAlso DRPBloodPolarity.SelectedIndex = 0 Then
                IBloodScreeningTestDto.NameBloodGroup = Nothing
                IBloodScreeningTestDto.RHtypeBloodGroup = Nothing
                IBloodScreeningTestDto.BloodGroup = Nothing
            ElseIf DRPbloodGroups.SelectedIndex <> 0 AndAlso DRPBloodPolarity.SelectedIndex = 0 Then
                IBloodScreeningTestDto.NameBloodGroup = Trim(DRPbloodGroups.SelectedItem.Text)
                IBloodScreeningTestDto.RHtypeBloodGroup = Nothing
                IBloodScreeningTestDto.BloodGroup = Nothing
            ElseIf DRPbloodGroups.SelectedIndex <> 0 AndAlso DRPBloodPolarity.SelectedIndex <> 0 Then

                IBloodScreeningTestDto.NameBloodGroup = Trim(DRPbloodGroups.SelectedItem.Text)
                If DRPBloodPolarity.SelectedValue = "Positive" Then
                    IBloodScreeningTestDto.RHtypeBloodGroup = "P"
                ElseIf DRPBloodPolarity.SelectedValue = "Negative" Then
                    IBloodScreeningTestDto.RHtypeBloodGroup = "N"
                End If
                ' A group and polarity both chosen must have produced a code in validateData. If
                ' not, the catch below logs the throw and reports it, and nothing is saved.
                If Len(Trim(sBloodGroup)) > 0 Then
                    IBloodScreeningTestDto.BloodGroup = Trim(sBloodGroup)
                Else
                    Throw New Exception("Error with blood group")
                End If
            End If


            ' The vitals are passed as the raw text typed, blank included; only the weight goes
            ' through Val.
            IBloodScreeningTestDto.WeightONScreening = Val(txtWeight.Value)
            IBloodScreeningTestDto.pulse = txtpulse.Value
            IBloodScreeningTestDto.sbp = txtSBP.Value
            IBloodScreeningTestDto.dbp = txtDBP.Value
            IBloodScreeningTestDto.temperature = txtTemp.Value
            ' The reactions checkbox becomes "Y" or "N".
            If (ChkRections.Checked = True) Then
                IBloodScreeningTestDto.ReactionStatus = "Y"
            ElseIf (ChkRections.Checked = False) Then
                IBloodScreeningTestDto.ReactionStatus = "N"
            End If
            IBloodScreeningTestDto.Reactions = txtReactions.Value

            ' Items are matched by trimmed, upper-cased text, so a renamed item matches no case
            ' and its field keeps the DTO default. Each matched item sets its field to "Y" when
            ' checked and "N" when not.
            For i = 0 To chkBackFrontTypes.Items.Count - 1
                Select Case chkBackFrontTypes.Items(i).Text.Trim.ToUpper
                    Case "-A"
                        If chkBackFrontTypes.Items(i).Selected = True Then
                            IBloodScreeningTestDto.minusA = "Y"
                        Else
                            IBloodScreeningTestDto.minusA = "N"
                        End If
                    Case "-AB"
                        If chkBackFrontTypes.Items(i).Selected = True Then
                            IBloodScreeningTestDto.minusAB = "Y"
                        Else
                            IBloodScreeningTestDto.minusAB = "N"
                        End If

                    Case "AC"
                        If chkBackFrontTypes.Items(i).Selected = True Then
                            IBloodScreeningTestDto.AC = "Y"
                        Else
                            IBloodScreeningTestDto.AC = "N"
                        End If
                    Case "ANTI H"
                        If chkBackFrontTypes.Items(i).Selected = True Then
                            IBloodScreeningTestDto.AntiH = "Y"
                        Else
                            IBloodScreeningTestDto.AntiH = "N"
                        End If
                    Case "-B"
                        If chkBackFrontTypes.Items(i).Selected = True Then
                            IBloodScreeningTestDto.minusB = "Y"
                        Else
                            IBloodScreeningTestDto.minusB = "N"
                        End If
                    Case "BC"
                        If chkBackFrontTypes.Items(i).Selected = True Then
                            IBloodScreeningTestDto.BC = "Y"
                        Else
                            IBloodScreeningTestDto.BC = "N"
                        End If
                    Case "-D"
                        If chkBackFrontTypes.Items(i).Selected = True Then
                            IBloodScreeningTestDto.minusD = "Y"
                        Else
                            IBloodScreeningTestDto.minusD = "N"
                        End If
                    Case "LECTIN"
                        If chkBackFrontTypes.Items(i).Selected = True Then
                            IBloodScreeningTestDto.Lectin = "Y"
                        Else
                            IBloodScreeningTestDto.Lectin = "N"
                        End If
                    Case "OC"
                        If chkBackFrontTypes.Items(i).Selected = True Then
                            IBloodScreeningTestDto.OC = "Y"
                        Else
                            IBloodScreeningTestDto.OC = "N"
                        End If
                    Case "SC"
                        If chkBackFrontTypes.Items(i).Selected = True Then
                            IBloodScreeningTestDto.SC = "Y"
                        Else
                            IBloodScreeningTestDto.SC = "N"
                        End If
                End Select
            Next

            ' In "N" mode the eight known names fill fixed Y/N fields and the list stays empty. In
            ' list mode only checked items are added, each as its code, and the fixed fields are
            ' left alone.
            For i = 0 To ChkInfections.Items.Count - 1

                If (hdnparam.Value.Trim() = "N") Then
                    Select Case ChkInfections.Items(i).Text.Trim.ToUpper
                        Case "ABNORMAL HEMOGLOBIN LEVEL"
                            If ChkInfections.Items(i).Selected = True Then
                                IBloodScreeningTestDto.AbnormalHemoglobin = "Y"
                            Else
                                IBloodScreeningTestDto.AbnormalHemoglobin = "N"
                            End If
                        Case "ANTI HIV"
                            If ChkInfections.Items(i).Selected = True Then
                                IBloodScreeningTestDto.antiHIV = "Y"
                            Else
                                IBloodScreeningTestDto.antiHIV = "N"
                            End If
                        Case "HBSAG"
                            If ChkInfections.Items(i).Selected = True Then
                                IBloodScreeningTestDto.HBSAG = "Y"
                            Else
                                IBloodScreeningTestDto.HBSAG = "N"
                            End If
                        Case "HCV"
                            If ChkInfections.Items(i).Selected = True Then
                                IBloodScreeningTestDto.HCV = "Y"
                            Else
                                IBloodScreeningTestDto.HCV = "N"
                            End If
                        Case "HIGH/LOW BLOOD PRESSURE"
                            If ChkInfections.Items(i).Selected = True Then
                                IBloodScreeningTestDto.HighlowBP = "Y"
                            Else
                                IBloodScreeningTestDto.HighlowBP = "N"
                            End If
                        Case "IRREGUD ANTIB"
                            If ChkInfections.Items(i).Selected = True Then
                                IBloodScreeningTestDto.IrregundantB = "Y"
                            Else
                                IBloodScreeningTestDto.IrregundantB = "N"
                            End If
                        Case "MP"
                            If ChkInfections.Items(i).Selected = True Then
                                IBloodScreeningTestDto.MP = "Y"
                            Else
                                IBloodScreeningTestDto.MP = "N"
                            End If
                        Case "VDRL"
                            If ChkInfections.Items(i).Selected = True Then
                                IBloodScreeningTestDto.VDRL = "Y"
                            Else
                                IBloodScreeningTestDto.VDRL = "N"
                            End If
                    End Select
                Else
                    IBloodInfectionDTO = New Cylaza.Sysatro.CAS.Core.BloodInfectionDTO
                    If ChkInfections.Items(i).Selected = True Then
                        IBloodInfectionDTO.BIC_CODE = ChkInfections.Items(i).Value
                        lstBloodInfectionDTO.Add(IBloodInfectionDTO)
                    End If
                End If


            Next

            ' Always assigned: an empty list in "N" mode or when nothing is checked.
            IBloodScreeningTestDto.InfNames = lstBloodInfectionDTO

            ' In N mode the recommended status, reason and blood volume are not recorded: they go
            ' as blanks and 0.
            If hidMode.Value <> "N" Then
                IBloodScreeningTestDto.RecommendedStatus = DRPstatus.SelectedValue
                IBloodScreeningTestDto.Reason = txtReason.Value.Trim
                IBloodScreeningTestDto.MaxBloodDrown = Val(txtBloodVolume.Value)
            Else
                IBloodScreeningTestDto.RecommendedStatus = ""
                IBloodScreeningTestDto.Reason = ""
                IBloodScreeningTestDto.MaxBloodDrown = 0
            End If


            ' Val gives 0 for a blank box; validateData already rejects that unless the status is
            ' "N".
            IBloodScreeningTestDto.HemoglobinLevel = Val(txtHemoglobin.Value)
            ' The code from the hidden field is saved, not the description shown in the text box.
            IBloodScreeningTestDto.LabTech = hidTechnician.Value.Trim
            Dim ScreeningdateinDateFormat As Date = Nothing
            ' The date must match dd/MM/yyyy, the format the form fills in. The catch below logs the
            ' throw and shows the save error.
            Dim bValidDate As Boolean = genFun.ConvertToDate(txtScreeningDate.Value, ScreeningdateinDateFormat, "dd/MM/yyyy")

            If bValidDate = False Then
                Throw New Exception("Invalid Screening Date")
            End If
            IBloodScreeningTestDto.ScreeningDate = ScreeningdateinDateFormat
            IBloodScreeningTestDto.Remarks = txtRemarks.Value.Trim
            IBloodScreeningTestDto.User = Session("UserCode")
            ' Disables the button before saving so it stays disabled after a success; the failure
            ' and error paths re-enable it.
            RunScript("$('#btnRegistration').attr('disabled', 'disabled');", True)
            ' A positive hidEditval updates that screening through the same call; 0 inserts a new
            ' one.
            If Val(hidEditval.Value) > 0 Then
                bRes = dalBloodBank.InsertScreeningTestInfo(IBloodScreeningTestDto, Val(hidEditval.Value), Trim(Session("HoCode")))
            Else
                bRes = dalBloodBank.InsertScreeningTestInfo(IBloodScreeningTestDto, 0, Trim(Session("HoCode")))
            End If

            ' On success the grid is rebound and the form cleared. clear() resets hidEditval to 0,
            ' so the next save is a new screening.
            If bRes Then
                RunScript("ShowSuccess();", False)
                btnViewRegistered.Visible = True
                InitializeInfo()
                clear()
            Else
                RunScript("ShowError('Warning','Sorry, Unable to save...Something went wrong ');", False)
                RunScript("$('#btnRegistration').removeAttr('disabled');", True)
            End If


        Catch ex As Exception
            ''---------Log Error--------------------
            Dim objGenFunction As New GenFunction
            objGenFunction.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            RunScript("ShowError('Warning','Sorry, Unable to save...Something went wrong ');", False)
            RunScript("$('#btnRegistration').removeAttr('disabled');", True)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same rule as the block in GetDonorDetails: the donor is blocked while today's
    ''' date is earlier than the last bleeding plus the gap in days. A donor with no rows, or with a
    ''' bleed count of 0, is never blocked.
    ''' </summary>
    Private Function IsWithinBleedingInterval(ByVal DonorID As Int32) As Boolean
        Dim dalBloodBank As New BloodBankBLL
        Dim dtBleeding As DataTable = dalBloodBank.DonorBleededHistory(DonorID.ToString, Trim(Session("HoCode")))
        If (dtBleeding.Rows.Count > 0 AndAlso dtBleeding.Rows(0)("Bleeded") > 0) Then
            Dim iBleedGap As Integer = dtBleeding.Rows(0)("BTN_BLEEDGAP")
            Dim dLastBleeded As Date = dtBleeding.Rows(0)("LastBleeded")
            Return DateTime.Now.Date < DateAdd(DateInterval.Day, iBleedGap, dLastBleeded)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns True when the form must not be saved, and sets BloodgroupCode when both group and
    ''' polarity are valid. The first ElseIf chain reports only its first failure, but the pressure,
    ''' reactions and group checks after it run regardless and can queue more warnings. Each failure
    ''' also queues the four client helpers that redraw the mandatory markers.
    ''' </summary>
    Public Function validateData(ByRef BloodgroupCode As String) As Boolean
        Dim sPolarity As String
        Dim objGenFunction As New GenFunction
        Try
            Dim falseReason As Boolean = False
            If (txtDonorID.Value.Trim.Length <= 0) Then
                RunScript("ShowError('Warning','Donor ID cannot be blank');", False)

                objGenFunction.RunScript(Me, "chkMandatoryhaemoglobin();", True)
                objGenFunction.RunScript(Me, "chkMandatoryReactions();", True)
                objGenFunction.RunScript(Me, "ChangeMadatory();", True)
                RunScript("setNotRecommendAutoReason();", True)
                cmbDonorType.Focus()
                falseReason = True
            ElseIf (Val(txtWeight.Value) <= 0) Then
                RunScript("ShowError('Warning','Please enter weight');", False)
                objGenFunction.RunScript(Me, "chkMandatoryhaemoglobin();", True)
                objGenFunction.RunScript(Me, "chkMandatoryReactions();", True)
                objGenFunction.RunScript(Me, "ChangeMadatory();", True)
                RunScript("setNotRecommendAutoReason();", True)
                txtWeight.Focus()
                falseReason = True
            ElseIf (Val(txtWeight.Value.Trim) < Val(weightlimit.Value) AndAlso DRPstatus.SelectedValue <> "N") Then
                RunScript("ShowError('Warning','Weight cannot be less than minimum limit');", False)
                objGenFunction.RunScript(Me, "chkMandatoryhaemoglobin();", True)
                objGenFunction.RunScript(Me, "chkMandatoryReactions();", True)
                objGenFunction.RunScript(Me, "ChangeMadatory();", True)
                RunScript("setNotRecommendAutoReason();", True)
                txtWeight.Focus()
                falseReason = True
            ElseIf (hdnhemoglobinstatus.Value = "N" AndAlso txtHemoglobin.Value > 0) AndAlso DRPstatus.SelectedValue <> "N" Then
                RunScript("ShowError('Warning','Hemoglobin level is abnormal, Please change the status to Not Recommended');", True)
                objGenFunction.RunScript(Me, "chkMandatoryhaemoglobin();", True)
                objGenFunction.RunScript(Me, "chkMandatoryReactions();", True)
                objGenFunction.RunScript(Me, "ChangeMadatory();", True)
                RunScript("setNotRecommendAutoReason();", True)
                falseReason = True
            ElseIf (Val(txtHemoglobin.Value) <= 0) AndAlso DRPstatus.SelectedValue <> "N" Then
                RunScript("ShowError('Warning','Hemoglobin level cannot be blank');", False)

                objGenFunction.RunScript(Me, "chkMandatoryhaemoglobin();", True)
                objGenFunction.RunScript(Me, "chkMandatoryReactions();", True)
                objGenFunction.RunScript(Me, "ChangeMadatory();", True)
                RunScript("setNotRecommendAutoReason();", True)
                txtHemoglobin.Focus()
                falseReason = True
            ElseIf (Val(txtBloodVolume.Value) <= 0 AndAlso DRPstatus.SelectedValue <> "N") = True And hidMode.Value <> "N" Then
                RunScript("ShowError('Warning','Blood volume cannot be blank');", False)

                objGenFunction.RunScript(Me, "chkMandatoryhaemoglobin();", True)
                objGenFunction.RunScript(Me, "chkMandatoryReactions();", True)
                objGenFunction.RunScript(Me, "ChangeMadatory();", True)
                RunScript("setNotRecommendAutoReason();", True)
                txtBloodVolume.Focus()
                falseReason = True
            ElseIf (txtTechnician.Value.Trim.Length <= 0) Then
                RunScript("ShowError('Warning','Lab Technican Name cannot be blank');", False)
                ' Re-enables the reason box so a not-recommended screening can still be given a
                ' reason after this error.
                If (DRPstatus.SelectedValue = "N") Then
                    txtReason.Disabled = False
                End If

                objGenFunction.RunScript(Me, "chkMandatoryhaemoglobin();", True)
                objGenFunction.RunScript(Me, "chkMandatoryReactions();", True)
                objGenFunction.RunScript(Me, "ChangeMadatory();", True)
                RunScript("setNotRecommendAutoReason();", True)
                txtTechnician.Focus()
                falseReason = True
            ElseIf (txtScreeningDate.Value.Trim.Length <= 0) Then
                RunScript("ShowError('Warning','Screening Date cannot be blank');", False)
                If (DRPstatus.SelectedValue = "N") Then
                    txtReason.Disabled = False
                End If

                objGenFunction.RunScript(Me, "chkMandatoryhaemoglobin();", True)
                objGenFunction.RunScript(Me, "chkMandatoryReactions();", True)
                objGenFunction.RunScript(Me, "ChangeMadatory();", True)
                RunScript("setNotRecommendAutoReason();", True)
                txtScreeningDate.Focus()
                falseReason = True
            ElseIf (DRPstatus.SelectedValue = "N" And txtReason.Value.Trim.Length <= 0) And hidMode.Value <> "N" Then
                RunScript("ShowError('Warning','Specify reason, if not recommended');", False)


                objGenFunction.RunScript(Me, "chkMandatoryhaemoglobin();", True)
                objGenFunction.RunScript(Me, "ChangeMadatory();", True)
                objGenFunction.RunScript(Me, "chkMandatoryReactions();", True)

                RunScript("setNotRecommendAutoReason();", True)
                txtReason.Disabled = False
                txtReason.Focus()
                falseReason = True
            End If
            Dim dalBloodBank As New BloodBankBLL
            Dim objCoreDto As Cylaza.Sysatro.CAS.Core.BloodBankParamSetingDTO = New Cylaza.Sysatro.CAS.Core.BloodBankParamSetingDTO()
            ' The pressure limits come from the parameter settings for the session's HoCode. These
            ' checks run even when an earlier check failed.
            objCoreDto = dalBloodBank.GetBloodBankParaMeterSettings(Trim(Session("HoCode")))


            If txtDBP.Value <> "" Then
                ' Entered text is compared as a number. For example, with a lower limit of 60, a
                ' DBP of "55" fails with "DBP must be greater than 60", and a blank box skips both
                ' checks.
                If (txtDBP.Value < objCoreDto.DBPLowerLimit) Then
                    RunScript("ShowError('Warning','DBP must be greater than " & objCoreDto.DBPLowerLimit & " ');", False)
                    objGenFunction.RunScript(Me, "chkMandatoryhaemoglobin();", True)
                    objGenFunction.RunScript(Me, "chkMandatoryReactions();", True)
                    objGenFunction.RunScript(Me, "ChangeMadatory();", True)
                    RunScript("setNotRecommendAutoReason();", True)

                    txtReason.Disabled = False
                    txtDBP.Focus()
                    falseReason = True
                End If
                If (txtDBP.Value > objCoreDto.DBPUpperLimit) Then
                    RunScript("ShowError('Warning','DBP must be less than " & objCoreDto.DBPUpperLimit & " ');", False)

                    objGenFunction.RunScript(Me, "chkMandatoryhaemoglobin();", True)
                    objGenFunction.RunScript(Me, "chkMandatoryReactions();", True)
                    objGenFunction.RunScript(Me, "ChangeMadatory();", True)
                    RunScript("setNotRecommendAutoReason();", True)

                    txtReason.Disabled = False
                    txtDBP.Focus()
                    falseReason = True
                End If
            End If
            If txtSBP.Value <> "" Then
                If (txtSBP.Value < objCoreDto.SBPLowerLimit) Then
                    RunScript("ShowError('Warning','SBP must be greater than " & objCoreDto.SBPLowerLimit & " ');", False)
                    objGenFunction.RunScript(Me, "chkMandatoryhaemoglobin();", True)
                    objGenFunction.RunScript(Me, "chkMandatoryReactions();", True)
                    objGenFunction.RunScript(Me, "ChangeMadatory();", True)
                    RunScript("setNotRecommendAutoReason();", True)

                    txtSBP.Focus()
                    falseReason = True
                End If
                If (txtSBP.Value > objCoreDto.SBPUpperLimit) Then
                    RunScript("ShowError('Warning','SBP must be less than " & objCoreDto.SBPUpperLimit & " ');", False)
                    objGenFunction.RunScript(Me, "chkMandatoryhaemoglobin();", True)
                    objGenFunction.RunScript(Me, "chkMandatoryReactions();", True)
                    objGenFunction.RunScript(Me, "ChangeMadatory();", True)
                    RunScript("setNotRecommendAutoReason();", True)

                    txtSBP.Focus()
                    falseReason = True
                End If
            End If
            ' Reactions text is required only when the reactions box is ticked.
            If (ChkRections.Checked = True AndAlso txtReactions.Value = "") Then
                RunScript("ShowError('Warning','Please enter Reactions');", False)
                objGenFunction.RunScript(Me, "chkMandatoryhaemoglobin();", True)
                objGenFunction.RunScript(Me, "chkMandatoryReactions();", True)
                objGenFunction.RunScript(Me, "ChangeMadatory();", True)
                RunScript("setNotRecommendAutoReason();", True)

                txtReactions.Focus()
                falseReason = True
            End If
            'Check Blood group with polarity is there in our system

            If DRPbloodGroups.SelectedIndex <> 0 AndAlso DRPBloodPolarity.SelectedIndex <> 0 Then

                If DRPBloodPolarity.SelectedValue = "Positive" Then
                    sPolarity = "P"
                End If
                If DRPBloodPolarity.SelectedValue = "Negative" Then
                    sPolarity = "N"
                End If


                Dim objExistBloodGroup = New Cylaza.Sysatro.CAS.Domain.BloodBankBLL().GetBloodGroupExistStatus(DRPbloodGroups.SelectedItem.Text, sPolarity)
                ' A missing or blank result rejects the pair and returns at once, leaving
                ' BloodgroupCode unchanged.
                If IsNothing(objExistBloodGroup) OrElse Len(objExistBloodGroup.ToString.Trim) = 0 Then
                    RunScript("ShowError('Warning','Selected blood group not permitted');", False)
                    falseReason = True
                    objGenFunction.RunScript(Me, "chkMandatoryhaemoglobin();", True)
                    objGenFunction.RunScript(Me, "chkMandatoryReactions();", True)
                    objGenFunction.RunScript(Me, "ChangeMadatory();", True)
                    RunScript("setNotRecommendAutoReason();", True)

                    Return falseReason

                Else
                    BloodgroupCode = UCase(objExistBloodGroup.ToString)

                End If
            ElseIf DRPbloodGroups.SelectedIndex = 0 Then
                RunScript("ShowError('Warning','Please select blood group');", False)
                objGenFunction.RunScript(Me, "chkMandatoryhaemoglobin();", True)
                objGenFunction.RunScript(Me, "chkMandatoryReactions();", True)
                objGenFunction.RunScript(Me, "ChangeMadatory();", True)
                RunScript("setNotRecommendAutoReason();", True)
                falseReason = True
                DRPbloodGroups.Focus()
            ElseIf DRPBloodPolarity.SelectedIndex = 0 Then
                RunScript("ShowError('Warning','Please select polarity');", False)
                objGenFunction.RunScript(Me, "chkMandatoryhaemoglobin();", True)
                objGenFunction.RunScript(Me, "chkMandatoryReactions();", True)
                objGenFunction.RunScript(Me, "ChangeMadatory();", True)
                RunScript("setNotRecommendAutoReason();", True)
                falseReason = True
                DRPBloodPolarity.Focus()
            End If
            Return falseReason
        Catch ex As Exception
            ' Any exception counts as invalid, so the save does not go ahead.
            RunScript("ShowError('Warning','Something went wrong');", False)
            objGenFunction.RunScript(Me, "chkMandatoryhaemoglobin();", True)
            objGenFunction.RunScript(Me, "chkMandatoryReactions();", True)
            objGenFunction.RunScript(Me, "ChangeMadatory();", True)
            RunScript("setNotRecommendAutoReason();", True)
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Loads a saved screening into the form for editing. GetDonorDetails runs first and its
    ''' clear(0) resets the screening fields, which are then overwritten from the record. If the
    ''' screening is not found, Rows(0) throws and the error is only logged.
    ''' </summary>
    Sub setGridViewSelectedRowData(ScreenID As Int32)
        Try
            Dim dalBloodBank As New BloodBankBLL
            Dim dt As New DataTable
            Dim dt1 As New DataTable
            Dim genFun As New GenFunction
            dt = dalBloodBank.GetScreenedDetailsWithID(ScreenID, Trim(Session("HoCode")))
            'Donor Details
            GetDonorDetails(dt.Rows(0)("BST_DONORID"))
            ' Math.Round with no digits rounds halves to even, so a stored 62.5 shows as 62 and
            ' 63.5 as 64; hemoglobin and blood volume are rounded the same way.
            txtWeight.Value = Math.Round(dt.Rows(0)("BST_WEIGHTONTEST"))
            txtDonorID.Value = dt.Rows(0)("BST_DONORID")
            txtHemoglobin.Value = Math.Round(dt.Rows(0)("BST_HEMOGLOBIN"), 0)
            txtBloodVolume.Value = Math.Round(dt.Rows(0)("BST_MAXBLOODDRAWN"), 0)
            If Not IsDBNull(dt.Rows(0)("Temp")) Then
                txtTemp.Value = dt.Rows(0)("Temp")
            Else
                txtTemp.Value = ""
            End If

            If Not IsDBNull(dt.Rows(0)("Pulse")) Then
                txtpulse.Value = dt.Rows(0)("Pulse")
            Else
                txtpulse.Value = ""
            End If

            If Not IsDBNull(dt.Rows(0)("SBP")) Then
                txtSBP.Value = dt.Rows(0)("SBP")
            Else
                txtSBP.Value = ""
            End If

            If Not IsDBNull(dt.Rows(0)("DBP")) Then
                txtDBP.Value = dt.Rows(0)("DBP")
            Else
                txtDBP.Value = ""
            End If
            If Not IsDBNull(dt.Rows(0)("Reactions")) Then
                txtReactions.Value = dt.Rows(0)("Reactions")
            Else
                txtReactions.Value = ""
            End If

            ' A status other than "N" or "Y" leaves the box as clear() set it.
            If dt.Rows(0)("ReactionStatus") = "N" Then
                ChkRections.Checked = False
            ElseIf dt.Rows(0)("ReactionStatus") = "Y" Then
                ChkRections.Checked = True
                txtReactions.Disabled = False
            End If
            genFun.RunScript(Me, "chkMandatoryReactions();", True)
            'BackFront Types
            If dt.Rows(0)("BST_MINUSA") = "Y" Then
                chkBackFrontTypes.Items(0).Selected = True
            Else
                chkBackFrontTypes.Items(0).Selected = False
            End If

            If dt.Rows(0)("BST_MINUSAB") = "Y" Then
                chkBackFrontTypes.Items(1).Selected = True
            Else
                chkBackFrontTypes.Items(1).Selected = False
            End If
            If dt.Rows(0)("BST_AC") = "Y" Then
                chkBackFrontTypes.Items(2).Selected = True
            Else
                chkBackFrontTypes.Items(2).Selected = False
            End If
            If dt.Rows(0)("BST_ANTIH") = "Y" Then
                chkBackFrontTypes.Items(3).Selected = True
            Else
                chkBackFrontTypes.Items(3).Selected = False
            End If
            If dt.Rows(0)("BST_MINUSB") = "Y" Then
                chkBackFrontTypes.Items(4).Selected = True
            Else
                chkBackFrontTypes.Items(4).Selected = False
            End If
            If dt.Rows(0)("BST_BC") = "Y" Then
                chkBackFrontTypes.Items(5).Selected = True
            Else
                chkBackFrontTypes.Items(5).Selected = False
            End If
            If dt.Rows(0)("BST_MINUSD") = "Y" Then
                chkBackFrontTypes.Items(6).Selected = True
            Else
                chkBackFrontTypes.Items(6).Selected = False
            End If
            If dt.Rows(0)("BST_LECTIN") = "Y" Then
                chkBackFrontTypes.Items(7).Selected = True
            Else
                chkBackFrontTypes.Items(7).Selected = False
            End If
            If dt.Rows(0)("BST_OC") = "Y" Then
                chkBackFrontTypes.Items(8).Selected = True
            Else
                chkBackFrontTypes.Items(8).Selected = False
            End If
            If dt.Rows(0)("BST_SC") = "Y" Then
                chkBackFrontTypes.Items(9).Selected = True
            Else
                chkBackFrontTypes.Items(9).Selected = False
            End If

            ' In "N" mode positions 0 to 7 map to the fixed infection columns in the sorted name
            ' order. In list mode every item whose value matches a stored code is checked, and the
            ' rest stay cleared.
            If (hdnparam.Value = "N") Then
                'Infections
                If dt.Rows(0)("BST_ABNORMALHEMO") = "Y" Then
                    ChkInfections.Items(0).Selected = True
                Else
                    ChkInfections.Items(0).Selected = False
                End If
                If dt.Rows(0)("BST_ANTIHIV") = "Y" Then
                    ChkInfections.Items(1).Selected = True
                Else
                    ChkInfections.Items(1).Selected = False
                End If
                If dt.Rows(0)("BST_HBSAG") = "Y" Then
                    ChkInfections.Items(2).Selected = True
                Else
                    ChkInfections.Items(2).Selected = False
                End If
                If dt.Rows(0)("BST_HCV") = "Y" Then
                    ChkInfections.Items(3).Selected = True
                Else
                    ChkInfections.Items(3).Selected = False
                End If
                If dt.Rows(0)("BST_PRESSUREVARIANCE") = "Y" Then
                    ChkInfections.Items(4).Selected = True
                Else
                    ChkInfections.Items(4).Selected = False
                End If
                If dt.Rows(0)("BST_IRREGUDANTB") = "Y" Then
                    ChkInfections.Items(5).Selected = True
                Else
                    ChkInfections.Items(5).Selected = False
                End If
                If dt.Rows(0)("BST_MP") = "Y" Then
                    ChkInfections.Items(6).Selected = True
                Else
                    ChkInfections.Items(6).Selected = False
                End If
                If dt.Rows(0)("BST_VDRL") = "Y" Then
                    ChkInfections.Items(7).Selected = True
                Else
                    ChkInfections.Items(7).Selected = False

                End If
            Else
                Dim dtInfections As DataTable
                Dim i As Integer
                dtInfections = New DataTable
                dtInfections = dalBloodBank.GetBloodInfectionsFrmMaster(ScreenID.ToString)
                For i = 0 To dtInfections.Rows.Count - 1
                    For Each item As ListItem In ChkInfections.Items
                        If item.Value = dtInfections.Rows(i)("BIC_CODE") Then
                            item.Selected = True
                        End If
                    Next
                Next
            End If

            ' The stored status is loaded only in O mode; in N mode the dropdown keeps index 0.
            If (hidMode.Value <> "N") Then
                DRPstatus.SelectedValue = dt.Rows(0)("BST_RECSTATUS")
            End If


            ' The reason is loaded and its box enabled only for status "N"; any other status
            ' blanks and disables it.
            If DRPstatus.SelectedValue = "N" Then
                txtReason.Value = dt.Rows(0)("BST_REASON")
                RunScript(" $('#txtReason').prop('disabled',false);")

            Else
                txtReason.Value = ""
                RunScript(" $('#txtReason').attr('disabled', 'disabled');", True)
            End If

            ' The record's technician name and code replace the user's default technician.
            txtTechnician.Value = dt.Rows(0)("LTC_DESC")
            hidTechnician.Value = dt.Rows(0)("BST_LABTECHCODE")
            txtScreeningDate.Value = Format(dt.Rows(0)("BST_SCREENINGDATE"), "dd/MM/yyyy")
            If Not IsDBNull(dt.Rows(0)("BST_REMARKS")) Then
                txtRemarks.Value = dt.Rows(0)("BST_REMARKS")
            Else
                txtRemarks.Value = ""
            End If

            RunScript("$('#cmbDonorType').focus();", True)
            RunScript("setNotRecommendAutoReason();", True)


            ' Set last because GetDonorDetails zeroes hidEditval through clear(0). The identity
            ' fields are then locked so the edit stays on the same donor until clear() unlocks
            ' them.
            hidEditval.Value = ScreenID
            txtDonorName.Attributes.Add("disabled", "disabled")
            txtDonorID.Attributes.Add("disabled", "disabled")
            cmbDonorType.Attributes.Add("disabled", "disabled")
        Catch ex As Exception
            ''---------Log Error--------------------
            Dim objGenFunction As New GenFunction
            objGenFunction.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Filters the grid by the search boxes and switches to the grid tab. Empty boxes pass "",
    ''' which the full listing also uses; the treated, termination and eighth filters are always
    ''' empty.
    ''' </summary>
    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Dim sDonorID As String = ""
        Dim sDonorType As String = ""
        Dim sDonorName As String = ""
        Dim sTreated As String = ""
        Dim sTerminations As String = ""
        Dim sLabTech As String = ""
        Dim sRecStatus As String = ""

        PRLeftDiv.Visible = False
        RunScript("$('#DIV2').removeClass('disply')", True)
        RunScript("$('#PRTitleDiv').addClass('disply');", True)
        btnAddNew.Visible = True
        btnViewRegistered.Visible = False
        btnRegistration.Visible = False

        If (txtDonorTypeSearch.Value.Length > 0) Then
            sDonorType = txtDonorTypeSearch.Value
        End If
        If (txtDonorIDSearch.Value.Length > 0) Then
            sDonorID = txtDonorIDSearch.Value
        End If
        If (txtDonorNameSearch.Value.Length > 0) Then
            sDonorName = txtDonorNameSearch.Value
        End If
        If (txtLabTechSearch.Value.Length > 0) Then
            sLabTech = txtLabTechSearch.Value
        End If
        If (txtRecStatus.Value.Length > 0) Then
            sRecStatus = txtRecStatus.Value
        End If


        Dim dalBloodBank As New BloodBankBLL
        Dim iCount As Integer
        If Val(hidHeight.Value) > 1 Then
            grdCampDetails.PageSize = Val(hidHeight.Value)
        End If

        grdCampDetails.DataSource = dalBloodBank.GetScreenedInfo(sDonorType, sDonorID, sDonorName, sTreated, sTerminations, sLabTech, sRecStatus, "", Trim(Session("HoCode")))
        grdCampDetails.DataBind()

        For iCount = 0 To grdCampDetails.Rows.Count - 1
            If hidMode.Value <> "N" Then
                grdCampDetails.Rows(iCount).Cells(13).Visible = True
                grdCampDetails.HeaderRow.Cells(13).Visible = True
            Else
                grdCampDetails.Rows(iCount).Cells(13).Visible = False
                grdCampDetails.HeaderRow.Cells(13).Visible = False
            End If
        Next
        ' Leaves the form in new-screening state, so a save after searching inserts instead of
        ' updating.
        hidEditval.Value = 0

        If (grdCampDetails.Rows.Count <= 0) Then
            RunScript("ShowError('Warning','No data exists ');", False)

        End If
        RunScript("$('#LiOne').removeClass('active');" & _
                                     "$('#LiTwo').addClass('active');", True)
        RunScript("$('#tab_5_contents').removeClass('tab_contents_active');" & _
              "$('#tab_grid_contents').addClass('tab_contents_active');", True)

    End Sub

    ''' <summary>
    ''' Rebinds everything, shows the entry form and resets it fully; clear() runs after
    ''' InitializeInfo so that index 0 exists in each dropdown.
    ''' </summary>
    Protected Sub btnRegClear_ServerClick(sender As Object, e As EventArgs) Handles btnRegClear.ServerClick
        InitializeInfo()
        PRLeftDiv.Visible = True
        RunScript("$('#DIV2').addClass('disply')", True)
        RunScript("$('#PRTitleDiv').removeClass('disply');", True)
        btnViewRegistered.Visible = True
        btnAddNew.Visible = False
        btnRegistration.Visible = True
        clear()

    End Sub

    ''' <summary>
    ''' Shows the entry form and rebinds the lists without calling clear(), so the text boxes keep
    ''' their posted values. Any exception is dropped.
    ''' </summary>
    Protected Sub btnAddNew_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddNew.ServerClick

        Try
            PRLeftDiv.Visible = True
            RunScript("$('#DIV2').addClass('disply');", True)
            RunScript("$('#PRTitleDiv').removeClass('disply');", True)
            btnAddNew.Visible = False
            btnViewRegistered.Visible = True
            btnRegistration.Visible = True
            InitializeInfo()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Empties the search boxes, then InitializeInfo rebinds the grid with no filters.
    ''' </summary>
    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        txtDonorTypeSearch.Value = ""
        txtDonorIDSearch.Value = ""
        txtDonorNameSearch.Value = ""
        txtLabTechSearch.Value = ""
        txtRecStatus.Value = ""

        PRLeftDiv.Visible = False
        RunScript("$('#DIV2').removeClass('disply')", True)
        RunScript("$('#PRTitleDiv').addClass('disply');", True)
        btnAddNew.Visible = True
        InitializeInfo()

    End Sub

    ''' <summary>
    ''' Rebinds the polarity list from the distinct "alias" values, using the alias as both text and
    ''' value, with "--Select--" at index 0. Each rebind drops the earlier selection. An empty
    ''' result keeps the existing items, and errors are only logged.
    ''' </summary>
    Sub loadBloodPolarity()
        Dim dalBloodBank As New BloodBankBLL
        Dim dt As New DataTable
        Dim dv As New DataView
        Try

            dt = dalBloodBank.loadBloodPolarity()
            If (dt.Rows.Count > 0) Then
                dt = dt.DefaultView.ToTable(True, "alias")
                dv = dt.DefaultView
                DRPBloodPolarity.DataSource = dv
                DRPBloodPolarity.Items.Clear()
                DRPBloodPolarity.SelectedIndex = -1
                DRPBloodPolarity.DataTextField = "alias"
                DRPBloodPolarity.DataValueField = "alias"
                DRPBloodPolarity.DataBind()
                DRPBloodPolarity.Items.Insert(0, "--Select--")
            End If
        Catch ex As Exception
            ''---------Log Error--------------------
            _genfun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' A new group resets the polarity to "--Select--", so the user has to pick the polarity again.
    ''' GetDonorDetails also calls this handler directly.
    ''' </summary>
    Protected Sub DRPbloodGroups_Change(sender As Object, e As EventArgs) Handles DRPbloodGroups.SelectedIndexChanged
        loadBloodPolarity()


    End Sub

End Class
