<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="DonorScreening.aspx.vb" Inherits="BloodBank_DonorScreening" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Donor Screening</title>
    <script src="<%= ResolveUrl("~/node_modules/jquery/dist/jquery.min.js") %>"></script>
    <style>
        body { font-family: Arial, sans-serif; font-size: 13px; margin: 16px; }
        .disply { display: none; }
        .tabs { list-style: none; padding: 0; margin: 0; border-bottom: 1px solid #999; }
        .tabs li { display: inline-block; padding: 6px 14px; cursor: pointer; border: 1px solid #999; border-bottom: none; background: #eee; }
        .tabs li.active { background: #fff; font-weight: bold; }
        .tab_contents { display: none; padding: 10px 0; }
        .tab_contents_active { display: block; }
        table.form td { padding: 3px 8px; vertical-align: top; }
        .mandatory { border: 1px solid #c00; }
        #msgBox { border: 1px solid #c00; background: #fee; padding: 8px; margin-bottom: 10px; }
        #msgBox.success { border-color: #080; background: #efe; }
    </style>
    <script>
        // Messages the code-behind registers; they may run before the body is parsed.
        function ShowError(title, message) {
            $(function () {
                $('#msgBox').removeClass('disply success');
                $('#msgText').append($('<p>').html('<b>' + title + ':</b> ' + message));
            });
        }
        function ShowSuccess() {
            $(function () {
                $('#msgBox').removeClass('disply').addClass('success');
                $('#msgText').append($('<p>').text('The screening was saved.'));
            });
        }
        // Whole years between two 'MM/dd/yyyy' dates.
        function getAge(dob, today) {
            var b = new Date(dob), t = new Date(today);
            var age = t.getFullYear() - b.getFullYear();
            if (t.getMonth() < b.getMonth() || (t.getMonth() == b.getMonth() && t.getDate() < b.getDate())) age--;
            $('#txtAge').val(age);
        }
        function chkMandatoryhaemoglobin() {
            var hb = parseFloat($('#txtHemoglobin').val());
            var abnormal = hb < parseFloat($('#HBlower').val()) || hb > parseFloat($('#HBupper').val());
            $('#hdnhemoglobinstatus').val(abnormal ? 'N' : 'Y');
        }
        function chkMandatoryReactions() {
            $('#txtReactions').prop('disabled', !$('#ChkRections').is(':checked'));
        }
        function setNotRecommendAutoReason() {
            $('#txtReason').prop('disabled', $('#DRPstatus').val() != 'N');
        }
        // Marks the fields that the save requires for the chosen status.
        function ChangeMadatory() {
            var notRecommended = $('#DRPstatus').val() == 'N', modeN = $('#hidMode').val() == 'N';
            $('#txtHemoglobin').toggleClass('mandatory', !notRecommended);
            $('#txtBloodVolume').toggleClass('mandatory', !notRecommended && !modeN);
            $('#txtReason').toggleClass('mandatory', notRecommended && !modeN);
        }
        // Puts the user's default technician back after the form was cleared.
        function mustDoFunctions() {
            if ($('#txtTechnician').val() == '' && $('#hidtechn').val() != '') {
                $('#txtTechnician').val($('#hidtechn').val());
                $('#hidTechnician').val($('#hidtechncode').val());
            }
        }
        function showTab(entry) {
            $('#LiOne').toggleClass('active', entry);
            $('#LiTwo').toggleClass('active', !entry);
            $('#tab_5_contents').toggleClass('tab_contents_active', entry);
            $('#tab_grid_contents').toggleClass('tab_contents_active', !entry);
        }
        $(function () {
            $('#LiOne').click(function () { showTab(true); });
            $('#LiTwo').click(function () { showTab(false); });
            // With the entry form hidden on the server, the registered screenings are shown.
            if ($('#PRLeftDiv').length == 0) showTab(false);
            $('#txtHemoglobin').change(chkMandatoryhaemoglobin);
            $('#ChkRections').click(chkMandatoryReactions);
            $('#DRPstatus').change(function () { setNotRecommendAutoReason(); ChangeMadatory(); });
            $('#msgClose').click(function () { $('#msgBox').addClass('disply'); $('#msgText').empty(); });
        });
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <div id="msgBox" class="disply"><div id="msgText"></div><input type="button" id="msgClose" value="OK" /></div>

        <input type="hidden" id="hidMode" runat="server" />
        <input type="hidden" id="hidEditval" runat="server" />
        <input type="hidden" id="hidTechnician" runat="server" />
        <input type="hidden" id="hidtechn" runat="server" />
        <input type="hidden" id="hidtechncode" runat="server" />
        <input type="hidden" id="hidHemoLowerLimit" runat="server" />
        <input type="hidden" id="hidHemoUpperLimit" runat="server" />
        <input type="hidden" id="hidMW45TO55BV" runat="server" />
        <input type="hidden" id="hidMWABOVE55BV" runat="server" />
        <input type="hidden" id="hidFWABOVE45BV" runat="server" />
        <input type="hidden" id="weightlimit" runat="server" />
        <input type="hidden" id="HBupper" runat="server" />
        <input type="hidden" id="HBlower" runat="server" />
        <input type="hidden" id="hdnhemoglobinstatus" runat="server" />
        <input type="hidden" id="hidHeight" runat="server" />
        <input type="hidden" id="hdnparam" runat="server" />

        <ul class="tabs">
            <li id="LiOne" class="active">Donor Screening</li>
            <li id="LiTwo">Registered Screenings</li>
        </ul>

        <div id="tab_5_contents" class="tab_contents tab_contents_active">
            <h3 id="PRTitleDiv">Donor Screening</h3>
            <div id="PRLeftDiv" runat="server">
                <table class="form">
                    <tr>
                        <td>Donor ID</td>
                        <td><input type="text" id="txtDonorID" runat="server" class="mandatory" />
                            <asp:Button ID="btnDonorLoad" runat="server" Text="Load" /></td>
                        <td>Donor Type</td>
                        <td><asp:DropDownList ID="cmbDonorType" runat="server" /></td>
                    </tr>
                    <tr>
                        <td>Donor Name</td>
                        <td><input type="text" id="txtDonorName" runat="server" /></td>
                        <td>Gender</td>
                        <td><input type="text" id="txtGender" runat="server" readonly="readonly" /></td>
                    </tr>
                    <tr>
                        <td>Date of Birth</td>
                        <td><input type="text" id="txtDOB" runat="server" readonly="readonly" /></td>
                        <td>Age</td>
                        <td><input type="text" id="txtAge" runat="server" readonly="readonly" /></td>
                    </tr>
                    <tr>
                        <td>Registration Date</td>
                        <td><input type="text" id="txtRegDate" runat="server" readonly="readonly" /></td>
                        <td>Blood Group / Polarity</td>
                        <td><asp:DropDownList ID="DRPbloodGroups" runat="server" CssClass="mandatory" />
                            <asp:DropDownList ID="DRPBloodPolarity" runat="server" CssClass="mandatory" /></td>
                    </tr>
                    <tr>
                        <td>Weight (kg)</td>
                        <td><input type="text" id="txtWeight" runat="server" class="mandatory" /></td>
                        <td>Hemoglobin (g/dL)</td>
                        <td><input type="text" id="txtHemoglobin" runat="server" /></td>
                    </tr>
                    <tr>
                        <td>Max Blood Volume (ml)</td>
                        <td><input type="text" id="txtBloodVolume" runat="server" /></td>
                        <td>Temperature</td>
                        <td><input type="text" id="txtTemp" runat="server" /></td>
                    </tr>
                    <tr>
                        <td>Pulse</td>
                        <td><input type="text" id="txtpulse" runat="server" /></td>
                        <td>SBP / DBP</td>
                        <td><input type="text" id="txtSBP" runat="server" size="6" /> /
                            <input type="text" id="txtDBP" runat="server" size="6" /></td>
                    </tr>
                    <tr>
                        <td><asp:CheckBox ID="ChkRections" runat="server" Text="Reactions" /></td>
                        <td colspan="3"><input type="text" id="txtReactions" runat="server" size="60" /></td>
                    </tr>
                    <tr>
                        <td>Back / Front Types</td>
                        <td colspan="3"><asp:CheckBoxList ID="chkBackFrontTypes" runat="server" RepeatColumns="5" RepeatDirection="Horizontal" /></td>
                    </tr>
                    <tr>
                        <td>Infections</td>
                        <td colspan="3"><asp:CheckBoxList ID="ChkInfections" runat="server" RepeatColumns="4" RepeatDirection="Horizontal" /></td>
                    </tr>
                    <tr>
                        <td>Status</td>
                        <td><asp:DropDownList ID="DRPstatus" runat="server">
                                <asp:ListItem Value="Y" Text="Recommended" />
                                <asp:ListItem Value="N" Text="Not Recommended" />
                            </asp:DropDownList></td>
                        <td>Reason</td>
                        <td><input type="text" id="txtReason" runat="server" /></td>
                    </tr>
                    <tr>
                        <td>Lab Technician</td>
                        <td><input type="text" id="txtTechnician" runat="server" class="mandatory" readonly="readonly" /></td>
                        <td>Screening Date (dd/MM/yyyy)</td>
                        <td><input type="text" id="txtScreeningDate" runat="server" class="mandatory" /></td>
                    </tr>
                    <tr>
                        <td>Remarks</td>
                        <td colspan="3"><input type="text" id="txtRemarks" runat="server" size="60" /></td>
                    </tr>
                    <tr>
                        <td>Replacements</td>
                        <td colspan="3"><asp:Label ID="LBLreplacementText" runat="server" /></td>
                    </tr>
                    <tr>
                        <td>Donor History</td>
                        <td colspan="3"><asp:Label ID="LBLdonorHistory" runat="server" /></td>
                    </tr>
                </table>
            </div>
        </div>

        <div id="tab_grid_contents" class="tab_contents">
            <h3 id="DIV2" class="disply">Registered Screenings</h3>
            Donor Type <input type="text" id="txtDonorTypeSearch" runat="server" size="10" />
            Donor ID <input type="text" id="txtDonorIDSearch" runat="server" size="6" />
            Donor Name <input type="text" id="txtDonorNameSearch" runat="server" size="12" />
            Lab Technician <input type="text" id="txtLabTechSearch" runat="server" size="12" />
            Status <input type="text" id="txtRecStatus" runat="server" size="12" />
            <asp:Button ID="btnSearch" runat="server" Text="Search" />
            <asp:Button ID="btnClear" runat="server" Text="Clear" />
            <asp:GridView ID="grdCampDetails" runat="server" AllowPaging="True" AutoGenerateColumns="False" CellPadding="4">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate>
                            <asp:LinkButton ID="lnkEdit" runat="server" Text="Edit" CommandName="EditItem" CommandArgument='<%# Eval("ScreenID") %>' />
                        </ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField DataField="ScreenID" HeaderText="Screening ID" />
                    <asp:BoundField DataField="DonorID" HeaderText="Donor ID" />
                    <asp:BoundField DataField="DonorType" HeaderText="Donor Type" />
                    <asp:BoundField DataField="DonorName" HeaderText="Donor Name" />
                    <asp:BoundField DataField="ScreeningDate" HeaderText="Screening Date" />
                    <asp:BoundField DataField="BloodGroup" HeaderText="Blood Group" />
                    <asp:BoundField DataField="Weight" HeaderText="Weight" />
                    <asp:BoundField DataField="Hemoglobin" HeaderText="Hemoglobin" />
                    <asp:BoundField DataField="BP" HeaderText="SBP/DBP" />
                    <asp:BoundField DataField="BloodVolume" HeaderText="Max Blood Volume" />
                    <asp:BoundField DataField="LabTechnician" HeaderText="Lab Technician" />
                    <asp:BoundField DataField="Remarks" HeaderText="Remarks" />
                    <asp:BoundField DataField="RecStatus" HeaderText="Status" />
                    <asp:BoundField DataField="Reason" HeaderText="Reason" />
                </Columns>
            </asp:GridView>
        </div>

        <p>
            <input type="button" id="btnRegistration" runat="server" value="Save" />
            <input type="button" id="btnRegClear" runat="server" value="Clear" />
            <input type="button" id="btnViewRegistered" runat="server" value="View Registered" />
            <input type="button" id="btnAddNew" runat="server" value="Add New" visible="false" />
        </p>
    </form>
</body>
</html>
