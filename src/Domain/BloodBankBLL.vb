Namespace Cylaza.Sysatro.CAS.Domain

    '**********************************************
    'Class name 	: BloodBankBLL
    'Purpose      	: The blood bank data calls over PostgreSQL (tables in schema.sql,
    '               	  connection string "BloodBank" in web.config).
    '***********************************************
    Public Class BloodBankBLL

        ' The seven leading filters are passed empty by the page, and no filtering is done on them.
        Public Function GetScreenedInfo(ByVal filter1 As String, ByVal filter2 As String, ByVal filter3 As String, ByVal filter4 As String,
                                        ByVal filter5 As String, ByVal filter6 As String, ByVal filter7 As String,
                                        ByVal status As String, ByVal hoCode As String) As DataTable
            ' Only the hospital's rows whose approval_status equals status, ignoring case, are
            ' returned, so "p" matches "P". The LEFT JOIN keeps screenings that have no matching
            ' doctor, and DOC_NAME and DPC_DESC are null for them. The quoted aliases keep
            ' mixed-case column names, because PostgreSQL folds unquoted names to lower case.
            Return Fill("SELECT s.screening_code AS ""ScreeningCode"", s.donor_type AS ""DonorType"", s.donor_id AS ""DonorID"", " &
                        "s.donor_name AS ""DonorName"", s.blood_group AS ""BloodGroup"", s.max_blood_drawn AS ""MaxBloodDrawn"", " &
                        "s.hemo AS ""Hemo"", s.bf_types AS ""BFtypes"", s.diagnosis AS ""Diagonise"", s.lab_technician AS ""LabTechnician"", " &
                        "s.bleeding_recommendation AS ""BleedingRecommendation"", s.rec_status AS ""BST_RECSTATUS"", " &
                        "s.exam_remarks AS ""Bsc_Examremarks"", d.doc_name AS ""DOC_NAME"", d.dpc_desc AS ""DPC_DESC"" " &
                        "FROM bb_screenings s LEFT JOIN bb_doctors d ON d.ho_code = s.ho_code AND d.do_code = s.do_code " &
                        "WHERE s.ho_code = @hoCode AND upper(s.approval_status) = upper(@status) ORDER BY s.screening_code",
                        "hoCode", hoCode, "status", status)
        End Function

        Public Function GetBloodBankDoctors(ByVal hoCode As String) As DataTable
            ' doc_name is returned twice, as DOC_NAME and as Dctr, so callers can bind to either
            ' column name. There is no ORDER BY, so row order is whatever the database returns.
            Return Fill("SELECT do_code AS ""DO_CODE"", doc_name AS ""DOC_NAME"", doc_name AS ""Dctr"" FROM bb_doctors WHERE ho_code = @hoCode",
                        "hoCode", hoCode)
        End Function

        ' True when the hospital's screening row was changed.
        Public Function UpdateScreeningTestDoctorApproval(ByVal screeningCode As String, ByVal status As String, ByVal doCode As String,
                                                          ByVal hoCode As String, ByVal mode As String, ByVal remarks As String,
                                                          ByVal reason As String) As Boolean
            ' The connection is opened explicitly because ExecuteNonQuery needs an open
            ' connection, which Fill does not. Using closes the connection even when the update
            ' throws.
            Using con As NpgsqlConnection = Connect()
                con.Open()
                ' ExecuteNonQuery returns the number of rows affected. Both ho_code and
                ' screening_code must match, so a screening code that belongs to another hospital
                ' changes nothing and the result is False.
                Return NewCommand(con, "UPDATE bb_screenings SET approval_status = @status, do_code = @doCode, exam_remarks = @remarks, " &
                                  "mode = @mode, reason = @reason WHERE ho_code = @hoCode AND screening_code = @screeningCode",
                                  "status", status, "doCode", doCode, "remarks", remarks, "mode", mode, "reason", reason,
                                  "hoCode", hoCode, "screeningCode", screeningCode).ExecuteNonQuery() > 0
            End Using
        End Function

        ''' <summary>
        ''' namesAndValues is passed on unchanged to NewCommand, so it must hold flat name, value
        ''' pairs.
        ''' </summary>
        Private Function Fill(ByVal sql As String, ByVal ParamArray namesAndValues() As Object) As DataTable
            Dim dt As New DataTable
            ' The connection is not opened here. The data adapter opens it for the fill and closes
            ' it again, and Using disposes both objects afterwards.
            Using con As NpgsqlConnection = Connect(), da As New NpgsqlDataAdapter(NewCommand(con, sql, namesAndValues))
                da.Fill(dt)
            End Using
            ' dt is created before the fill, so a query that returns no rows still gives back a
            ' DataTable, not Nothing.
            Return dt
        End Function

        Private Function Connect() As NpgsqlConnection
            ' Each call builds a new, unopened connection. The caller owns it and must open and
            ' dispose it.
            Return New NpgsqlConnection(ConfigurationManager.ConnectionStrings("BloodBank").ConnectionString)
        End Function

        ' Parameters come as name, value pairs; a value of Nothing is stored as NULL.
        Private Function NewCommand(ByVal con As NpgsqlConnection, ByVal sql As String, ByVal ParamArray namesAndValues() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sql, con)
            ' The loop steps by two, reading index i as the name and i+1 as its value, so the
            ' array length must be even. For example, ("hoCode", "H001") adds a single parameter
            ' bound to @hoCode.
            For i As Integer = 0 To namesAndValues.Length - 1 Step 2
                ' AddWithValue infers the database type from the .NET value. Names are given
                ' without '@' and still bind to the @name placeholders in the SQL.
                cmd.Parameters.AddWithValue(CStr(namesAndValues(i)), If(namesAndValues(i + 1), DBNull.Value))
            Next
            Return cmd
        End Function

    End Class

End Namespace
