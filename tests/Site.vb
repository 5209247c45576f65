' The running site (./site.sh start) driven as a browser drives it, and its database.
Public Class Site
    ''' <summary>
    ''' Open appends its query string, such as "?Mode=N", to this address.
    ''' </summary>
    Public Const PageUrl As String = "http://127.0.0.1:8080/BloodBank/ApproveRejectScreenedDoctors.aspx"
    Public Const ConnectionString As String = "Host=127.0.0.1;Port=5433;Database=bloodbank;Username=postgres"

    ''' <summary>
    ''' The cookie container keeps the session cookie between Open and Post, as a browser would.
    ''' </summary>
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer})
    ''' <summary>
    ''' Open records the URL, including its query string, so that Post sends the form back to the
    ''' same address.
    ''' </summary>
    Private url As String
    ''' <summary>
    ''' Holds the last response body. Post reads the form fields from it and then replaces it with
    ''' the new response.
    ''' </summary>
    Public Html As String

    Public Sub Open(Optional ByVal query As String = "")
        url = PageUrl & query
        Html = client.GetStringAsync(url).Result
    End Sub

    ' Posts the form with every field that a browser posts (enabled ones, with their current values), changed as given.
    Public Sub Post(ByVal ParamArray changes() As String)
        Dim fields As New Dictionary(Of String, String)
        ' Group 1 is the tag name and group 2 its attributes. For select and textarea, group 3 is
        ' the content up to the matching closing tag.
        For Each m As Match In Regex.Matches(Html, "<(input|select|textarea)\b([^>]*)>(?:(.*?)</\1>)?", RegexOptions.Singleline)
            Dim name As String = Attribute(m.Groups(2).Value, "name")
            ' Browsers do not post unnamed or disabled controls, and they post buttons only when
            ' clicked, so these are skipped. Callers add the clicked button through changes.
            If name Is Nothing OrElse m.Groups(2).Value.Contains("disabled=") OrElse
               {"submit", "button"}.Contains(Attribute(m.Groups(2).Value, "type")) Then Continue For
            Select Case m.Groups(1).Value
                Case "input" : fields(name) = If(Attribute(m.Groups(2).Value, "value"), "")
                Case "textarea" : fields(name) = WebUtility.HtmlDecode(m.Groups(3).Value)
                Case "select"
                    ' A select posts its selected option, or its first option when none is marked
                    ' selected. A select with no options posts "".
                    Dim chosen As Match = Regex.Match(m.Groups(3).Value, "<option selected=""selected"" value=""([^""]*)""")
                    If Not chosen.Success Then chosen = Regex.Match(m.Groups(3).Value, "<option value=""([^""]*)""")
                    fields(name) = WebUtility.HtmlDecode(chosen.Groups(1).Value)
            End Select
        Next
        For i As Integer = 0 To changes.Length - 1 Step 2
            ' Changes override parsed fields or add new ones, such as __EVENTTARGET, which the
            ' page itself does not contain.
            fields(changes(i)) = changes(i + 1)
        Next
        Dim response As HttpResponseMessage = client.PostAsync(url, New FormUrlEncodedContent(fields)).Result
        ' EnsureSuccessStatusCode throws on an error status, so a server failure fails the test
        ' instead of being parsed as the page.
        Html = response.EnsureSuccessStatusCode().Content.ReadAsStringAsync().Result
    End Sub

    ' The rendered table with that id, or "" when the page has none.
    Public Function Table(ByVal id As String) As String
        ' The non-greedy .*? stops at the first </table> after the opening tag. A failed match has
        ' the value "".
        Dim m As Match = Regex.Match(Html, "<table id=""" & id & """.*?</table>", RegexOptions.Singleline)
        Return m.Value
    End Function

    Private Shared Function Attribute(ByVal tag As String, ByVal name As String) As String
        ' Only double-quoted attributes preceded by whitespace are found, and their values are
        ' HTML-decoded.
        Dim m As Match = Regex.Match(tag, "\s" & name & "=""([^""]*)""")
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function

    ' Runs the SQL with $1, $2... bound to the values, and returns the first column of the first row.
    Public Shared Function Sql(ByVal text As String, ByVal ParamArray values() As Object) As Object
        Using con As New NpgsqlConnection(ConnectionString)
            con.Open()
            Using cmd As New NpgsqlCommand(text, con)
                For Each v As Object In values
                    ' The parameters are unnamed, so they bind by position to $1, $2 and so on.
                    ' Nothing is sent as NULL.
                    cmd.Parameters.Add(New NpgsqlParameter With {.Value = If(v, DBNull.Value)})
                Next
                ' ExecuteScalar returns Nothing for statements that produce no rows, such as
                ' INSERT or TRUNCATE.
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Shared Sub AddDoctor(ByVal hoCode As String, ByVal doCode As String, ByVal name As String)
        Sql("INSERT INTO bb_doctors (ho_code, do_code, doc_name, dpc_desc) VALUES ($1, $2, $3, 'Blood Bank')", hoCode, doCode, name)
    End Sub

    Public Shared Sub AddScreening(ByVal hoCode As String, ByVal code As String, Optional ByVal status As String = "P",
                                   Optional ByVal recStatus As String = "Y", Optional ByVal doCode As String = Nothing,
                                   Optional ByVal remarks As String = Nothing)
        ' donor_name is built as 'Donor ' followed by the code. Blood drawn and haemoglobin are
        ' fixed at 450 and 13.4.
        Sql("INSERT INTO bb_screenings (ho_code, screening_code, donor_name, max_blood_drawn, hemo, approval_status, rec_status, do_code, exam_remarks) " &
            "VALUES ($1, $2, 'Donor ' || $2, 450, 13.4, $3, $4, $5, $6)", hoCode, code, status, recStatus, doCode, remarks)
    End Sub

    Public Shared Function Stored(ByVal code As String) As String
        ' coalesce turns null fields into "", so an untouched pending row reads "P|||". Only rows
        ' for H001 are read.
        Return CStr(Sql("SELECT concat_ws('|', approval_status, coalesce(do_code, ''), coalesce(exam_remarks, ''), coalesce(reason, '')) FROM bb_screenings WHERE ho_code = 'H001' AND screening_code = $1", code))
    End Function
End Class
