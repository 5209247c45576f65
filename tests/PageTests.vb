' What the page does, through the running site. Each test starts from empty tables and inserts its own rows;
' the site's hospital (HoCode in web.config) is H001, and H002 stands for another one.
Public Class PageTests
    ''' <summary>
    ''' This is posted as the btnRegistration value so that the form carries the save button, as a
    ''' browser click does. Site.Post skips submit inputs, so the tests add the button themselves.
    ''' </summary>
    Private Const Save As String = "Save [Alt+S]"
    ''' <summary>
    ''' xUnit creates a new instance for each test, so each test gets its own Site and cookie
    ''' container, and no session is shared between tests.
    ''' </summary>
    Private ReadOnly browser As New Site

    ''' <summary>
    ''' This runs before every test. TRUNCATE empties both tables in one statement, then two doctors
    ''' are added for H001 and one for H002, so the listings can show that the other hospital's
    ''' doctor is left out.
    ''' </summary>
    Public Sub New()
        Site.Sql("TRUNCATE bb_screenings, bb_doctors")
        ' Dr. Varma (D2) is inserted before Dr. Menon (D1), so the alphabetical dropdown order
        ' asserted later is not simply insertion order.
        Site.AddDoctor("H001", "D2", "Dr. Varma")
        Site.AddDoctor("H001", "D1", "Dr. Menon")
        Site.AddDoctor("H002", "D9", "Dr. Elsewhere")
    End Sub

    Private Shared Function Values(ByVal html As String, ByVal pattern As String) As List(Of String)
        ' Returns the first capture group of every match, in document order. Singleline lets '.'
        ' cross line breaks.
        Return Regex.Matches(html, pattern, RegexOptions.Singleline).Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    Private Shared Function PendingCodes(ByVal html As String) As List(Of String)
        ' Reads the value of each hidden field whose name ends in $hidScreeningCode, which gives
        ' one entry per rendered pending row.
        Return Values(html, "\$hidScreeningCode""[^>]*value=""([^""]*)""")
    End Function

    <Fact>
    Public Sub ListsThisHospitalsActivePendingRowsTheDecidedOnesAndTheDoctors()
        Site.AddScreening("H001", "SC1")
        Site.AddScreening("H001", "SC2")
        ' recStatus "N" marks SC3 inactive, so it must stay off the pending list even though its
        ' status is P.
        Site.AddScreening("H001", "SC3", recStatus:="N")
        Site.AddScreening("H002", "SC4")
        ' Decided rows carry a doctor code, whose name then appears in the "Approved by" or
        ' "Rejected by" caption.
        Site.AddScreening("H001", "SC5", "A", doCode:="D1", remarks:="Fit")
        Site.AddScreening("H001", "SC6", "R", doCode:="D2", remarks:="Low haemoglobin")
        browser.Open()

        Dim pending As String = browser.Table("tblPending")
        ' Only SC1 and SC2 qualify: SC3 is inactive, SC4 belongs to H002, and SC5 and SC6 are
        ' already decided.
        Assert.Equal({"SC1", "SC2"}, PendingCodes(pending))
        ' Serial numbers count the rows as shown, starting at 1.
        Assert.Equal({"1", "2"}, Values(pending, "\$hidSLno""[^>]*value=""([^""]*)"""))
        Assert.Matches("style='padding: 5px; width: 5%;'>\s*Max. Blood Drawn", pending)
        Assert.Matches("(?s)SC5.*Fit.*Approved by Dr. Menon,Blood Bank", browser.Table("tblApprovedlist"))
        Assert.Matches("(?s)SC6.*Low haemoglobin.*Rejected by Dr. Varma,Blood Bank", browser.Table("tblRejected"))
        ' Only H001's doctors appear, sorted by name after the --Select-- prompt. Dr. Elsewhere
        ' from H002 is absent.
        Assert.Equal({"--Select--", "Dr. Menon", "Dr. Varma"},
                     Values(Regex.Match(browser.Html, "<select name=""DRPdoctors"".*?</select>", RegexOptions.Singleline).Value, "<option[^>]*>([^<]*)<"))
        Assert.Contains("$('#btnRegistration').css('visibility', 'visible')", browser.Html)
    End Sub

    <Fact>
    Public Sub ModeNHidesMaxBloodDrawnAndOffersTheRecommendationAndReason()
        Site.AddScreening("H001", "SC1")
        browser.Open("?Mode=N")

        Dim pending As String = browser.Table("tblPending")
        ' In Mode=N the Max. Blood Drawn column is hidden, the recommendation dropdown and reason
        ' box take full width, and the approval dropdown is hidden.
        Assert.Matches("style='Display:none'>\s*Max. Blood Drawn", pending)
        Assert.Matches("\$DRPstatus""[^>]*style=""width:100%""", pending)
        Assert.Matches("\$DRPapprovalstatus""[^>]*style=""Display:none""", pending)
        Assert.Matches("\$txtReason""[^>]*style=""width:87%""", pending)
    End Sub

    <Fact>
    Public Sub AnEmptyPendingListAnswersItsWarningAndHidesSave()
        Site.AddScreening("H001", "SC5", "A", doCode:="D1")
        browser.Open()

        Assert.Contains("ShowError('Warning','No pending list is avilable');", browser.Html)
        ' Table returns "" when no tblPending is rendered at all.
        Assert.Equal("", browser.Table("tblPending"))
        Assert.Contains("$('#btnRegistration').css('visibility', 'hidden')", browser.Html)
    End Sub

    <Fact>
    Public Sub SaveStoresTheDecidedRowsWithTheDoctorAndRemarksAndMovesThem()
        Site.AddScreening("H001", "SC1")
        Site.AddScreening("H001", "SC2")
        Site.AddScreening("H001", "SC3")
        browser.Open()
        ' ctl01 and ctl02 are the repeater items for SC1 and SC2. SC3 keeps its default, so the
        ' test shows that untouched rows are not written.
        browser.Post("DRPdoctors", "D1",
                     "rptScreenedDetailsPending$ctl01$DRPapprovalstatus", "Approved", "rptScreenedDetailsPending$ctl01$txtRemarks", "Fit to donate",
                     "rptScreenedDetailsPending$ctl02$DRPapprovalstatus", "Rejected", "rptScreenedDetailsPending$ctl02$txtRemarks", "Low haemoglobin",
                     "btnRegistration", Save)

        ' Stored joins approval_status, do_code, exam_remarks and reason with '|'. So "Approved"
        ' posted from the dropdown is stored as "A", the shared doctor is D1, and the reason is
        ' empty.
        Assert.Equal("A|D1|Fit to donate|", Site.Stored("SC1"))
        Assert.Equal("R|D1|Low haemoglobin|", Site.Stored("SC2"))
        Assert.Equal("P|||", Site.Stored("SC3"))
        Assert.Contains("ShowSuccess();", browser.Html)
        ' After the save the page lists again, and only SC3 remains pending.
        Assert.Equal({"SC3"}, PendingCodes(browser.Table("tblPending")))
        Assert.Matches("(?s)SC1.*Fit to donate.*Approved by Dr. Menon", browser.Table("tblApprovedlist"))
        Assert.Matches("(?s)SC2.*Low haemoglobin.*Rejected by Dr. Menon", browser.Table("tblRejected"))
    End Sub

    <Fact>
    Public Sub ModeNSaveStoresTheRecommendationAndTheReason()
        Site.AddScreening("H001", "SC1")
        Site.AddScreening("H001", "SC2")
        browser.Open("?Mode=N")
        ' In Mode=N the decision comes from DRPstatus, which posts the codes A and R directly.
        browser.Post("DRPdoctors", "D2",
                     "rptScreenedDetailsPending$ctl01$DRPstatus", "A", "rptScreenedDetailsPending$ctl01$txtRemarks", "Fit",
                     "rptScreenedDetailsPending$ctl02$DRPstatus", "R", "rptScreenedDetailsPending$ctl02$txtRemarks", "Unfit",
                     "rptScreenedDetailsPending$ctl02$txtReason", "Recent illness",
                     "btnRegistration", Save)

        Assert.Equal("A|D2|Fit|", Site.Stored("SC1"))
        ' A reason was posted only for SC2, so only SC2 has the fourth field filled.
        Assert.Equal("R|D2|Unfit|Recent illness", Site.Stored("SC2"))
        Assert.Contains("ShowSuccess();", browser.Html)
    End Sub

    <Fact>
    Public Sub ApproveAllThenSaveStoresEveryPendingRow()
        Site.AddScreening("H001", "SC1")
        Site.AddScreening("H001", "SC2")
        browser.Open()
        ' Posting __EVENTTARGET imitates the link's postback, and the page that comes back must
        ' have both rows' dropdowns set to Approved.
        browser.Post("__EVENTTARGET", "LNKapproveAll")
        Assert.Equal(2, Regex.Matches(browser.Html, "<option selected=""selected"" value=""Approved"">").Count)
        browser.Post("DRPdoctors", "D2", "btnRegistration", Save)

        ' No remarks were entered, so exam_remarks is stored empty.
        Assert.Equal("A|D2||", Site.Stored("SC1"))
        Assert.Equal("A|D2||", Site.Stored("SC2"))
    End Sub

    <Fact>
    Public Sub SaveWithEveryRowPendingStoresNothingAndWarns()
        Site.AddScreening("H001", "SC1")
        browser.Open()
        browser.Post("DRPdoctors", "D1", "btnRegistration", Save)

        Assert.Contains("ShowError('Warning','Sorry, No changes found to update status ');", browser.Html)
        Assert.Equal("P|||", Site.Stored("SC1"))
    End Sub

    <Fact>
    Public Sub ADataLayerFailureIsLoggedAndThePageStillAnswers()
        ' The path is resolved from the test output folder, four levels up and into src.
        Dim log As String = Path.Combine(AppContext.BaseDirectory, "../../../../src/BloodBank.log")
        ' Recording the current length lets the assertion look only at text added during this
        ' test.
        Dim before As Integer = If(File.Exists(log), File.ReadAllText(log).Length, 0)
        ' Renaming the table makes the page's screening queries fail while the site is running.
        Site.Sql("ALTER TABLE bb_screenings RENAME TO bb_screenings_away")
        Try
            browser.Open()
        Finally
            ' Finally restores the table even if Open throws, so later tests find it.
            Site.Sql("ALTER TABLE bb_screenings_away RENAME TO bb_screenings")
        End Try

        Assert.Contains("Approve/Reject Screened Donors by Doctors", browser.Html)
        Assert.Contains("Method : InitializeRPTcontainerPending", File.ReadAllText(log).Substring(before))
    End Sub

    <Fact>
    Public Sub ThePageLoadsItsScriptsAndEachIsServed()
        browser.Open()
        Dim client As New HttpClient
        For Each src As String In {"../node_modules/jquery/dist/jquery.min.js", "../node_modules/jquery-ui/dist/jquery-ui.min.js", "ApproveRejectScreenedDoctors.js"}
            Assert.Contains("<script src=""" & src & """", browser.Html)
            Dim text As String = client.GetStringAsync(New Uri(New Uri(Site.PageUrl), src)).Result
            If src = "ApproveRejectScreenedDoctors.js" Then
                For Each name As String In {"ShowError(title, message)", "ShowSuccess()", "validateDr()", "loadTabs()"}
                    Assert.Contains("function " & name, text)
                Next
                Assert.Contains("window.close()", text)
            End If
        Next
    End Sub
End Class
