''' <summary>
''' Test helper for the database: the test branches TST (infections as eight flags) and TSL
''' (infections as a list of codes), emptied before each test, and the rows tests add to them.
''' </summary>
Public Module Db
    ''' <summary>
    ''' The CAS_DB environment variable, when set, replaces the local default connection string.
    ''' </summary>
    Private ReadOnly ConnectionString As String = If(Environment.GetEnvironmentVariable("CAS_DB"),
        "Server=127.0.0.1;Port=3306;Database=cas;User ID=cas;Password=cas;")

    ''' <summary>
    ''' Used for statements as well as queries; it returns the first column of the first row, or
    ''' Nothing when there is none.
    ''' </summary>
    Public Function Scalar(ByVal sql As String, ByVal ParamArray nameValues() As Object) As Object
        Using connection As New MySqlConnection(ConnectionString)
            connection.Open()
            Using command As New MySqlCommand(sql, connection)
                For i As Integer = 0 To nameValues.Length - 1 Step 2
                    command.Parameters.AddWithValue(nameValues(i), nameValues(i + 1))
                Next
                Return command.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Sub ResetBranches()
        Const branches As String = " IN ('TST', 'TSL');"
        ' This runs as one batch separated by semicolons. Infection rows are removed first because
        ' their subquery finds screenings by branch. REPLACE INTO resets both branches' settings
        ' to known values on every run.
        Scalar("DELETE FROM BB_SCREENING_INFECTION WHERE BSI_SCREENID IN (SELECT BST_ID FROM BB_SCREENING WHERE BST_HOCODE IN ('TST', 'TSL'));" &
               "DELETE FROM BB_SCREENING WHERE BST_HOCODE" & branches & "DELETE FROM BB_DONOR WHERE DNC_HOCODE" & branches &
               "DELETE FROM BB_BLEEDING WHERE BTN_HOCODE" & branches & "DELETE FROM BB_REPLACEMENT WHERE BRP_HOCODE" & branches &
               "REPLACE INTO BB_PARAMSETTINGS VALUES ('TST', 45, 12.5, 17, 'N', 350, 450, 350, 60, 100, 100, 180)," &
               " ('TSL', 45, 12.5, 17, 'L', 350, 450, 350, 60, 100, 100, 180);")
    End Sub

    Public Sub AddDonor(ByVal id As Integer, Optional ByVal sex As String = "M", Optional ByVal weight As Integer = 60,
                        Optional ByVal branch As String = "TST", Optional ByVal name As String = "Test Donor",
                        Optional ByVal type As String = "VOL")
        ' Every donor gets the same birth and registration dates and the group code APOS, so tests
        ' vary only id, sex, weight, branch, name and type.
        Scalar("INSERT INTO BB_DONOR VALUES (@id, @ho, @type, @name, '1990-03-05', @sex, 'APOS', @weight, '2024-01-10')",
               "@id", id, "@ho", branch, "@name", name, "@sex", sex, "@weight", weight, "@type", type)
    End Sub

    Public Sub AddBleed(ByVal donorId As Integer, ByVal bledOn As Date, ByVal gapDays As Integer, Optional ByVal rejected As String = Nothing)
        ' INSERT ... SELECT takes the branch from the donor row, so calling this before AddDonor
        ' inserts nothing.
        Scalar("INSERT INTO BB_BLEEDING (BTN_HOCODE, BTN_DONORID, BTN_BLEEDDATE, BTN_BLEEDGAP, BTN_REJECTREASON)" &
               " SELECT DNC_HOCODE, DNC_ID, @on, @gap, @rejected FROM BB_DONOR WHERE DNC_ID = @id",
               "@id", donorId, "@on", bledOn, "@gap", gapDays, "@rejected", rejected)
    End Sub

    ''' <summary>Adds a screening of the donor, as an earlier save would have.</summary>
    Public Sub AddScreening(ByVal donorId As Integer, Optional ByVal status As String = "Y", Optional ByVal technician As String = "LT01")
        ' This builds ", BST_MINUSA = 'N'" and so on for all 18 flag columns, the same ones
        ' InsertScreeningTestInfo writes.
        Dim flags As String = String.Concat("MINUSA MINUSAB AC ANTIH MINUSB BC MINUSD LECTIN OC SC ABNORMALHEMO ANTIHIV HBSAG HCV PRESSUREVARIANCE IRREGUDANTB MP VDRL".
                                            Split(" "c).Select(Function(f) ", BST_" & f & " = 'N'"))
        ' Each call adds a screening dated today with hemoglobin 14 and volume 450, so repeated
        ' calls give identical rows that differ only in BST_ID.
        Scalar("INSERT INTO BB_SCREENING SET BST_HOCODE = (SELECT DNC_HOCODE FROM BB_DONOR WHERE DNC_ID = @id), BST_DONORID = @id," &
               " BST_WEIGHTONTEST = 60, BST_REACTIONSTATUS = 'N', BST_RECSTATUS = @status, BST_REASON = '', BST_MAXBLOODDRAWN = 450," &
               " BST_HEMOGLOBIN = 14, BST_LABTECHCODE = @tech, BST_SCREENINGDATE = CURDATE(), BST_CREATEDON = NOW()" & flags, "@id", donorId, "@status", status, "@tech", technician)
    End Sub
End Module
