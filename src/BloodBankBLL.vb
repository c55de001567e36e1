Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' The blood bank's data access for the Donor Screening page, against MariaDB through the
    ''' "CAS" connection string of Web.config.
    ''' </summary>
    Public Class BloodBankBLL

        ''' <summary>
        ''' Opens a new connection from the "CAS" connection string and returns it already open. The
        ''' caller owns it and must dispose it; every caller here does so through Using.
        ''' </summary>
        Private Shared Function OpenConnection() As MySqlConnection
            Dim connection As New MySqlConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString)
            connection.Open()
            Return connection
        End Function

        ''' <summary>Runs a query with parameters given as name, value pairs.</summary>
        Private Shared Function GetTable(ByVal sql As String, ByVal ParamArray nameValues() As Object) As DataTable
            ' dt.Load reads every row while the reader is still open, so the returned table stays
            ' usable after the connection below is closed.
            Dim dt As New DataTable
            Using connection As MySqlConnection = OpenConnection()
                Using command As New MySqlCommand(sql, connection)
                    AddParameters(command, nameValues)
                    Using reader As MySqlDataReader = command.ExecuteReader()
                        dt.Load(reader)
                    End Using
                End Using
            End Using
            Return dt
        End Function

        Private Shared Sub AddParameters(ByVal command As MySqlCommand, ByVal nameValues() As Object)
            For i As Integer = 0 To nameValues.Length - 1 Step 2
                command.Parameters.AddWithValue(nameValues(i), If(nameValues(i + 1), DBNull.Value))
            Next
        End Sub

        Public Function GetBloodDonorTypes() As DataTable
            Return GetTable("SELECT BDTC_Code, BDTC_Name FROM BB_DONORTYPE")
        End Function

        Public Function GetBloodGroups(ByVal name As String, ByVal rhType As String) As DataTable
            ' An empty name or rhType switches that test off: ("B", "") returns the B rows of both
            ' polarities, and ("", "") returns every row. Nothing is sent as NULL, and NULL = ''
            ' is never true, so a Nothing value returns no rows rather than acting as empty.
            Return GetTable("SELECT BG_Code, BGC_NAME, BGC_RHTYPE FROM BB_BLOODGROUP" &
                            " WHERE (@name = '' OR BGC_NAME = @name) AND (@rh = '' OR BGC_RHTYPE = @rh)",
                            "@name", name, "@rh", rhType)
        End Function

        Public Function loadBloodPolarity() As DataTable
            ' Every RH type other than 'P', NULL included, reads as Negative. DISTINCT leaves at
            ' most two rows, and descending order puts Positive before Negative.
            Return GetTable("SELECT DISTINCT CASE BGC_RHTYPE WHEN 'P' THEN 'Positive' ELSE 'Negative' END AS alias" &
                            " FROM BB_BLOODGROUP ORDER BY alias DESC")
        End Function

        Public Function GetBloodGroupExistStatus(ByVal groupName As String, ByVal rhType As String) As Object
            Using connection As MySqlConnection = OpenConnection()
                Using command As New MySqlCommand("SELECT BG_Code FROM BB_BLOODGROUP WHERE BGC_NAME = @name AND BGC_RHTYPE = @rh", connection)
                    AddParameters(command, {"@name", groupName, "@rh", rhType})
                    ' ExecuteScalar gives the BG_Code of the first matching row, or Nothing when
                    ' no row matches the name and RH type.
                    Return command.ExecuteScalar()
                End Using
            End Using
        End Function

        Public Function GetBloodBackFrontTypes() As DataTable
            Return GetTable("SELECT BBFD_code, BBFD_name FROM BB_BACKFRONTTYPE")
        End Function

        Public Function GetBloodInfections() As DataTable
            Return GetTable("SELECT BIC_CODE, BIC_Name FROM BB_INFECTION")
        End Function

        Public Function GetBloodComponents() As DataTable
            Return GetTable("SELECT COMPNTNAME FROM BB_COMPONENT")
        End Function

        ''' <summary>The branch's settings; all zero and no infection type when it has none.</summary>
        Public Function GetBloodBankParaMeterSettings(ByVal hoCode As String) As BloodBankParamSetingDTO
            Dim settings As New BloodBankParamSetingDTO
            Dim dt As DataTable = GetTable("SELECT * FROM BB_PARAMSETTINGS WHERE HO_CODE = @ho", "@ho", hoCode)
            If dt.Rows.Count > 0 Then
                ' Each column is converted to the property's type on assignment. A NULL in any
                ' column read here fails that conversion and throws, so no settings are returned.
                With dt.Rows(0)
                    settings.MinWeight = .Item("MinWeight")
                    settings.HaemoLower = .Item("HaemoLower")
                    settings.HaemoUpper = .Item("HaemoUpper")
                    settings.Infectionstypes = .Item("Infectionstypes")
                    settings.MaleWeigthBetwee45and55 = .Item("MaleWeigthBetwee45and55")
                    settings.MaleWeigthAbove55 = .Item("MaleWeigthAbove55")
                    settings.FemaleWeigthAbove45 = .Item("FemaleWeigthAbove45")
                    settings.DBPLowerLimit = .Item("DBPLowerLimit")
                    settings.DBPUpperLimit = .Item("DBPUpperLimit")
                    settings.SBPLowerLimit = .Item("SBPLowerLimit")
                    settings.SBPUpperLimit = .Item("SBPUpperLimit")
                End With
            End If
            Return settings
        End Function

        Public Function GetHemoUpperLowerLimit() As DataTable
            ' LIMIT 1 with no ORDER BY returns one BB_HEMOLIMITS row, with no defined choice when
            ' the table holds several. An empty table gives an empty DataTable.
            Return GetTable("SELECT HemoLowerLimit, HemoUpperLimit, MW45TO55BV, MWABOVE55BV, FWABOVE45BV FROM BB_HEMOLIMITS LIMIT 1")
        End Function

        Public Function GetDefaultLabTechnician(ByVal userCode As String) As DataTable
            ' The inner join drops any default whose LT_CODE has no LAB_TECHNICIAN row.
            Return GetTable("SELECT t.LT_CODE, t.LTC_DESC FROM LAB_TECHNICIAN_DEFAULT d" &
                            " JOIN LAB_TECHNICIAN t ON t.LT_CODE = d.LT_CODE WHERE d.USER_CODE = @user", "@user", userCode)
        End Function

        Public Function GetDonorDetailsWithID(ByVal donorId As Integer, ByVal hoCode As String) As DataTable
            ' The LEFT JOIN keeps a donor whose DNC_GROUP is missing or unknown, with BGC_NAME,
            ' BGC_RHTYPE and Polarity as NULL. Polarity is also NULL for any RH code other than
            ' 'P' or 'N'. Dates come back as day/month/year text.
            Return GetTable("SELECT d.DNC_DONORTYPE, d.DNC_NAME AS Donor, DATE_FORMAT(d.DNC_DOB, '%d/%m/%Y') AS DOB," &
                            " DATE_FORMAT(d.DNC_REGDATE, '%d/%m/%Y') AS RegDate, d.DNC_SEX, d.DNC_GROUP, g.BGC_NAME, g.BGC_RHTYPE," &
                            " CASE g.BGC_RHTYPE WHEN 'P' THEN 'Positive' WHEN 'N' THEN 'Negative' END AS Polarity, d.DNC_WEIGHT" &
                            " FROM BB_DONOR d LEFT JOIN BB_BLOODGROUP g ON g.BG_Code = d.DNC_GROUP" &
                            " WHERE d.DNC_ID = @id AND d.DNC_HOCODE = @ho", "@id", donorId, "@ho", hoCode)
        End Function

        Public Function DonorReplacementHistory(ByVal donorId As String, ByVal hoCode As String) As DataTable
            ' GROUP_CONCAT joins the ids in ascending order, so ids 7 and 12 give "Id - 7, Id -
            ' 12". An aggregate with no matching rows would still return one NULL row; HAVING
            ' COUNT(*) > 0 makes it return no row at all.
            Return GetTable("SELECT GROUP_CONCAT(CONCAT('Id - ', BRP_ID) ORDER BY BRP_ID SEPARATOR ', ') AS Replacement" &
                            " FROM BB_REPLACEMENT WHERE BRP_DONORID = @id AND BRP_HOCODE = @ho HAVING COUNT(*) > 0",
                            "@id", donorId, "@ho", hoCode)
        End Function

        Public Function DonorScreenedHistory(ByVal donorId As String, ByVal hoCode As String) As DataTable
            ' An aggregate with no GROUP BY always returns exactly one row, so a donor never
            ' screened in the branch gets Screenings 0 and LastScreening NULL.
            Return GetTable("SELECT COUNT(*) AS Screenings, MAX(BST_CREATEDON) AS LastScreening FROM BB_SCREENING" &
                            " WHERE BST_DONORID = @id AND BST_HOCODE = @ho", "@id", donorId, "@ho", hoCode)
        End Function

        Public Function DonorBleededHistory(ByVal donorId As String, ByVal hoCode As String) As DataTable
            ' This always returns one row. The subquery takes BTN_BLEEDGAP from the latest bleed,
            ' so with no bleeds Bleeded is 0 and LastBleeded and BTN_BLEEDGAP are both NULL. @id
            ' and @ho are each used twice but bound only once.
            Return GetTable("SELECT COUNT(*) AS Bleeded, MAX(BTN_BLEEDDATE) AS LastBleeded," &
                            " (SELECT l.BTN_BLEEDGAP FROM BB_BLEEDING l WHERE l.BTN_DONORID = @id AND l.BTN_HOCODE = @ho" &
                            " ORDER BY l.BTN_BLEEDDATE DESC LIMIT 1) AS BTN_BLEEDGAP" &
                            " FROM BB_BLEEDING WHERE BTN_DONORID = @id AND BTN_HOCODE = @ho", "@id", donorId, "@ho", hoCode)
        End Function

        Public Function DonorLastRejection(ByVal donorId As String, ByVal hoCode As String) As DataTable
            ' Only the latest bleed counts. A NULL reason on it reads 'Nothing', earlier
            ' rejections are not looked at, and a donor with no bleeds gets no row.
            Return GetTable("SELECT IFNULL(BTN_REJECTREASON, 'Nothing') AS RejectedText FROM BB_BLEEDING" &
                            " WHERE BTN_DONORID = @id AND BTN_HOCODE = @ho ORDER BY BTN_BLEEDDATE DESC LIMIT 1",
                            "@id", donorId, "@ho", hoCode)
        End Function

        ''' <summary>
        ''' The branch's screenings for the grid, newest first, narrowed by each search value given.
        ''' </summary>
        Public Function GetScreenedInfo(ByVal donorType As String, ByVal donorId As String, ByVal donorName As String,
                                        ByVal treated As String, ByVal terminations As String, ByVal labTech As String,
                                        ByVal recStatus As String, ByVal unused As String, ByVal hoCode As String) As DataTable
            ' Wrapping the branch's rows as x lets the outer WHERE filter on display aliases. An
            ' empty search value is skipped; any other is a prefix of the displayed text, so rec
            ' "Not" finds only 'N' rows and "Rec" only 'Y' rows, while the donor id must match
            ' exactly. A Nothing value becomes NULL and excludes every row. CONCAT_WS skips NULLs,
            ' giving "B Negative" or "120/80". Rows created in the same second fall back to higher
            ' ScreenID first.
            Return GetTable("SELECT * FROM (SELECT s.BST_ID AS ScreenID, s.BST_DONORID AS DonorID, t.BDTC_Name AS DonorType," &
                            " d.DNC_NAME AS DonorName, DATE_FORMAT(s.BST_SCREENINGDATE, '%d/%m/%Y') AS ScreeningDate," &
                            " CONCAT_WS(' ', s.BST_GROUPNAME, CASE s.BST_RHTYPE WHEN 'P' THEN 'Positive' WHEN 'N' THEN 'Negative' END) AS BloodGroup," &
                            " s.BST_WEIGHTONTEST AS Weight, s.BST_HEMOGLOBIN AS Hemoglobin, CONCAT_WS('/', s.BST_SBP, s.BST_DBP) AS BP," &
                            " s.BST_MAXBLOODDRAWN AS BloodVolume, l.LTC_DESC AS LabTechnician, s.BST_REMARKS AS Remarks," &
                            " CASE s.BST_RECSTATUS WHEN 'Y' THEN 'Recommended' WHEN 'N' THEN 'Not Recommended' ELSE '' END AS RecStatus," &
                            " s.BST_REASON AS Reason, s.BST_CREATEDON" &
                            " FROM BB_SCREENING s JOIN BB_DONOR d ON d.DNC_ID = s.BST_DONORID" &
                            " LEFT JOIN BB_DONORTYPE t ON t.BDTC_Code = d.DNC_DONORTYPE" &
                            " LEFT JOIN LAB_TECHNICIAN l ON l.LT_CODE = s.BST_LABTECHCODE WHERE s.BST_HOCODE = @ho) x" &
                            " WHERE (@type = '' OR DonorType LIKE CONCAT(@type, '%')) AND (@id = '' OR DonorID = @id)" &
                            " AND (@name = '' OR DonorName LIKE CONCAT(@name, '%')) AND (@tech = '' OR LabTechnician LIKE CONCAT(@tech, '%'))" &
                            " AND (@rec = '' OR RecStatus LIKE CONCAT(@rec, '%')) ORDER BY BST_CREATEDON DESC, ScreenID DESC",
                            "@ho", hoCode, "@type", donorType, "@id", donorId, "@name", donorName, "@tech", labTech, "@rec", recStatus)
        End Function

        Public Function GetScreenedDetailsWithID(ByVal screenId As Integer, ByVal hoCode As String) As DataTable
            ' The branch condition makes an id from another branch return an empty table; the
            ' aliases only add short names beside the s.* columns.
            Return GetTable("SELECT s.*, s.BST_TEMP AS Temp, s.BST_PULSE AS Pulse, s.BST_SBP AS SBP, s.BST_DBP AS DBP," &
                            " s.BST_REACTIONS AS Reactions, s.BST_REACTIONSTATUS AS ReactionStatus, l.LTC_DESC" &
                            " FROM BB_SCREENING s LEFT JOIN LAB_TECHNICIAN l ON l.LT_CODE = s.BST_LABTECHCODE" &
                            " WHERE s.BST_ID = @id AND s.BST_HOCODE = @ho", "@id", screenId, "@ho", hoCode)
        End Function

        Public Function GetBloodInfectionsFrmMaster(ByVal screenId As String) As DataTable
            ' This matches on the screening id alone, with no branch condition.
            Return GetTable("SELECT BIC_CODE FROM BB_SCREENING_INFECTION WHERE BSI_SCREENID = @id", "@id", screenId)
        End Function

        ''' <summary>
        ''' Writes a screening: a new one when screenId is 0, else that one again. Its infection
        ''' codes are replaced, and a blood group code given becomes the donor's group.
        ''' </summary>
        Public Function InsertScreeningTestInfo(ByVal dto As BloodBankScreeningTestDto, ByVal screenId As Integer, ByVal hoCode As String) As Boolean
            ' One SET list serves both statements below, since MySQL's INSERT ... SET takes the
            ' same column = value form as UPDATE. A column added here is written on both paths.
            Const columns As String = "BST_GROUPNAME = @groupName, BST_RHTYPE = @rh, BST_BLOODGROUP = @group, BST_WEIGHTONTEST = @weight," &
                " BST_PULSE = @pulse, BST_SBP = @sbp, BST_DBP = @dbp, BST_TEMP = @temp, BST_REACTIONSTATUS = @reactionStatus," &
                " BST_REACTIONS = @reactions, BST_MINUSA = @minusA, BST_MINUSAB = @minusAB, BST_AC = @ac, BST_ANTIH = @antiH," &
                " BST_MINUSB = @minusB, BST_BC = @bc, BST_MINUSD = @minusD, BST_LECTIN = @lectin, BST_OC = @oc, BST_SC = @sc," &
                " BST_ABNORMALHEMO = @abnormalHemo, BST_ANTIHIV = @antiHIV, BST_HBSAG = @hbsag, BST_HCV = @hcv," &
                " BST_PRESSUREVARIANCE = @pressure, BST_IRREGUDANTB = @irregudAntiB, BST_MP = @mp, BST_VDRL = @vdrl," &
                " BST_RECSTATUS = @recStatus, BST_REASON = @reason, BST_MAXBLOODDRAWN = @volume, BST_HEMOGLOBIN = @hemoglobin," &
                " BST_LABTECHCODE = @labTech, BST_SCREENINGDATE = @screeningDate, BST_REMARKS = @remarks, BST_USER = @user"
            Try
                Using connection As MySqlConnection = OpenConnection()
                    Using transaction As MySqlTransaction = connection.BeginTransaction()
                        ' One command carries every parameter through all statements of the
                        ' transaction. Each statement uses only the names it mentions.
                        Dim command As New MySqlCommand("", connection, transaction)
                        AddParameters(command, {"@id", screenId, "@ho", hoCode, "@donor", dto.DonorID,
                            "@groupName", dto.NameBloodGroup, "@rh", dto.RHtypeBloodGroup, "@group", dto.BloodGroup,
                            "@weight", dto.WeightONScreening, "@pulse", NullIfBlank(dto.pulse), "@sbp", NullIfBlank(dto.sbp),
                            "@dbp", NullIfBlank(dto.dbp), "@temp", NullIfBlank(dto.temperature),
                            "@reactionStatus", dto.ReactionStatus, "@reactions", NullIfBlank(dto.Reactions),
                            "@minusA", Flag(dto.minusA), "@minusAB", Flag(dto.minusAB), "@ac", Flag(dto.AC), "@antiH", Flag(dto.AntiH),
                            "@minusB", Flag(dto.minusB), "@bc", Flag(dto.BC), "@minusD", Flag(dto.minusD), "@lectin", Flag(dto.Lectin),
                            "@oc", Flag(dto.OC), "@sc", Flag(dto.SC), "@abnormalHemo", Flag(dto.AbnormalHemoglobin),
                            "@antiHIV", Flag(dto.antiHIV), "@hbsag", Flag(dto.HBSAG), "@hcv", Flag(dto.HCV),
                            "@pressure", Flag(dto.HighlowBP), "@irregudAntiB", Flag(dto.IrregundantB), "@mp", Flag(dto.MP),
                            "@vdrl", Flag(dto.VDRL), "@recStatus", dto.RecommendedStatus, "@reason", dto.Reason,
                            "@volume", dto.MaxBloodDrown, "@hemoglobin", dto.HemoglobinLevel, "@labTech", dto.LabTech,
                            "@screeningDate", dto.ScreeningDate, "@remarks", NullIfBlank(dto.Remarks), "@user", dto.User})
                        If screenId > 0 Then
                            command.CommandText = "UPDATE BB_SCREENING SET " & columns & " WHERE BST_ID = @id AND BST_HOCODE = @ho"
                            ' A screenId above 0 rewrites that screening. If no row is affected,
                            ' the method returns before Commit, so none of this call's writes is
                            ' kept.
                            If command.ExecuteNonQuery() = 0 Then Return False
                        Else
                            ' A screenId of 0 or below inserts. Branch, donor and creation time
                            ' are set only here, so an update never moves a screening to another
                            ' donor or branch.
                            command.CommandText = "INSERT INTO BB_SCREENING SET BST_HOCODE = @ho, BST_DONORID = @donor, BST_CREATEDON = NOW(), " & columns
                            command.ExecuteNonQuery()
                            screenId = command.LastInsertedId
                        End If
                        ' screenId now holds either the given id or the new auto-increment id, so
                        ' the infection rows below point at this screening.
                        command.Parameters("@id").Value = screenId
                        ' Deleting first leaves the infection rows as exactly the given list. A
                        ' resave with fewer codes drops the rest, and an InfNames of Nothing
                        ' leaves none.
                        command.CommandText = "DELETE FROM BB_SCREENING_INFECTION WHERE BSI_SCREENID = @id"
                        command.ExecuteNonQuery()
                        command.CommandText = "INSERT INTO BB_SCREENING_INFECTION (BSI_SCREENID, BIC_CODE) VALUES (@id, @code)"
                        ' @code is added once with a placeholder, so the loop only changes its
                        ' value. Each list entry becomes one row.
                        command.Parameters.AddWithValue("@code", "")
                        For Each infection As BloodInfectionDTO In If(dto.InfNames, New List(Of BloodInfectionDTO))
                            command.Parameters("@code").Value = infection.BIC_CODE
                            command.ExecuteNonQuery()
                        Next
                        ' A blank or Nothing BloodGroup leaves the donor's group unchanged. A
                        ' given one, such as "BNEG", is copied to the donor's DNC_GROUP.
                        If Len(Trim(dto.BloodGroup)) > 0 Then
                            command.CommandText = "UPDATE BB_DONOR SET DNC_GROUP = @group WHERE DNC_ID = @donor AND DNC_HOCODE = @ho"
                            command.ExecuteNonQuery()
                        End If
                        transaction.Commit()
                        Return True
                    End Using
                End Using
            Catch ex As Exception
                ' Any failure in opening, writing or committing is logged with the exception text
                ' and returned as False, without committing.
                Call New GenFunction().AddToLogFile("Method : InsertScreeningTestInfo , Exception: " & ex.Message, ex, "", "")
                Return False
            End Try
        End Function

        Private Shared Function NullIfBlank(ByVal value As String) As Object
            ' Whitespace-only text counts as blank and goes on as Nothing, which AddParameters
            ' sends as NULL. Non-blank text is kept untrimmed, so " 80" stays " 80".
            If Len(Trim(value)) = 0 Then Return Nothing
            Return value
        End Function

        Private Shared Function Flag(ByVal value As String) As String
            ' Only Nothing becomes "N". An empty string is stored as empty, and any other text is
            ' stored as given.
            Return If(value, "N")
        End Function

    End Class
End Namespace
