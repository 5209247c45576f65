' Lists screened records for the session's HoCode in three repeaters (pending, approved and
' rejected), fills a blood bank doctor dropdown, and saves approval or rejection choices made on
' the pending rows. On first load InitializeContents binds all four controls. The bulk link
' handlers only change the selected status of each pending row. Nothing reaches the database until
' btnRegistration_Click walks the pending rows and calls UpdateScreeningTestDoctorApproval for
' each row moved off Pending. The query string value Mode picks the dropdown each row uses:
' DRPstatus with letter codes in Mode "N", DRPapprovalstatus with words otherwise, and both reduce
' to the same first-letter code on save.
Imports System.Web
Imports System.Collections.Generic
Imports System.IO
Imports System.Data
Imports Cylaza.Sysatro.CAS.Domain
Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Linq

Partial Class BloodBank_ApproveRejectScreenedDoctors
    Inherits System.Web.UI.Page

#Region "LoadEvent"
    '**********************************************
    'Function name	: Page_Load
    'Created    	: 01-03-2017
    'Purpose      	: For Validating the user authentication and initialize .
    'Parameters    	: sender, e
    'Return value   : none
    '***********************************************
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Defaults are applied only on the first request. On postbacks the repeater items are
        ' rebuilt from view state, so the statuses the user picked survive until
        ' btnRegistration_Click reads them.
        If Page.IsPostBack = False Then
            InitializeContents()
            For i As Integer = 0 To rptScreenedDetailsPending.Items.Count - 1
                ' With Mode "N" the row's DRPstatus list uses codes such as "P". Otherwise
                ' DRPapprovalstatus uses words such as "Pending". The same test recurs in every
                ' handler that touches the pending rows.
                If Not IsNothing(Request("Mode")) And Request("Mode") = "N" Then
                    CType(rptScreenedDetailsPending.Items(i).FindControl("DRPstatus"), DropDownList).SelectedValue = "P"
                Else
                    CType(rptScreenedDetailsPending.Items(i).FindControl("DRPapprovalstatus"), DropDownList).SelectedValue = "Pending"
                End If
                ' hidSelectedStatus always receives the word form, whatever the Mode.
                CType(rptScreenedDetailsPending.Items(i).FindControl("hidSelectedStatus"), HtmlInputHidden).Value = "Pending" 'Added on 22-Mar-17
            Next
        End If

        ' This runs on every request, including postbacks, so the save button and status panel are
        ' shown only while at least one pending row is bound. With zero rows both are hidden.
        If rptScreenedDetailsPending.Items.Count > 0 Then
            RunScript(" $('#btnRegistration').css('visibility', 'visible');", True)
            RunScript(" $('#StatusChangingDiv').css('visibility', 'visible');", True)
        Else
            RunScript(" $('#btnRegistration').css('visibility', 'hidden');", True)
            RunScript(" $('#StatusChangingDiv').css('visibility', 'hidden');", True)
        End If
        ' Passing True wraps each script in a document ready handler, so these calls run after the
        ' page's elements exist.
        RunScript("loadTabs();", True)
    End Sub
#End Region

#Region "UserDefinedFunctions"
    ''**********************************************
    ''Function name	: InitializeRPTcontainerPending
    ''Created    	: 01-03-2017
    ''Purpose      	: For Loading the items.
    ''Parameters    	: none
    ''Return value  : none
    ''***********************************************
    Public Sub InitializeRPTcontainerPending()
        ' Errors are logged and not rethrown, so a failure leaves the repeater as it was and
        ' InitializeContents still goes on to the next list.
        Try
            Dim objBl As New BloodBankBLL
            Dim ds As New DataTable
            Dim objGenfun As New GenFunction
            ' Seven empty filters and the status "p" request the pending records for the session's
            ' HoCode.
            ds = objBl.GetScreenedInfo("", "", "", "", "", "", "", "p", Trim(Session("HoCode")))
            If ds.Rows.Count > 0 Then
                ' Only rows with BST_RECSTATUS 'Y' are shown. When the table has rows but none
                ' match, the result is the same as an empty table: the repeater is cleared and a
                ' warning is shown.
                If ds.Select("[BST_RECSTATUS]='Y'").Length > 0 Then
                    Dim dt As DataTable
                    dt = ds.Select("[BST_RECSTATUS]='Y'").CopyToDataTable
                    ' SLNO is inserted as the first column and numbered from 1 in row order. For
                    ' example, three matching rows get 1, 2 and 3, whatever keys the data holds.
                    dt.Columns.Add("SLNO").SetOrdinal(0) 'Added cloumn 'SLNO'
                    For i As Integer = 0 To dt.Rows.Count - 1
                        dt.Rows(i)("SLNO") = i + 1
                    Next 'Added on 09-Mar-2017
                    rptScreenedDetailsPending.DataSource = dt
                    rptScreenedDetailsPending.DataBind()
                Else
                    ' Binding Nothing empties the repeater, so rows from an earlier bind do not
                    ' linger after a save removes the last pending record.
                    rptScreenedDetailsPending.DataSource = Nothing
                    rptScreenedDetailsPending.DataBind()
                    objGenfun.RunScript(Me, "ShowError('Warning','No pending list is avilable');", False)
                End If
            Else
                rptScreenedDetailsPending.DataSource = Nothing
                rptScreenedDetailsPending.DataBind()
                objGenfun.RunScript(Me, "ShowError('Warning','No pending list is avilable');", False)
            End If
            ' Every newly bound pending row is set to Pending in the dropdown matching Mode, so a
            ' rebind after a save starts each row unchanged and would be skipped on the next save.
            For i As Integer = 0 To rptScreenedDetailsPending.Items.Count - 1
                If Not IsNothing(Request("Mode")) And Request("Mode") = "N" Then
                    CType(rptScreenedDetailsPending.Items(i).FindControl("DRPstatus"), DropDownList).SelectedValue = "P"
                Else
                    CType(rptScreenedDetailsPending.Items(i).FindControl("DRPapprovalstatus"), DropDownList).SelectedValue = "Pending"
                End If
                CType(rptScreenedDetailsPending.Items(i).FindControl("hidSelectedStatus"), HtmlInputHidden).Value = "Pending" 'Added on 22-Mar-17
            Next
        Catch ex As Exception
            Dim objGenfun As New GenFunction
            objGenfun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    Public Sub InitializeRPTcontainerApproved()
        Try
            Dim objBl As New BloodBankBLL
            Dim ds As New DataTable
            Dim objGenfun As New GenFunction
            ' This follows the same flow as the pending loader with status "A", but row controls
            ' are not reset afterwards.
            ds = objBl.GetScreenedInfo("", "", "", "", "", "", "", "A", Trim(Session("HoCode")))
            If ds.Rows.Count > 0 Then
                If ds.Select("[BST_RECSTATUS]='Y'").Length > 0 Then
                    Dim dt As DataTable
                    dt = ds.Select("[BST_RECSTATUS]='Y'").CopyToDataTable
                    dt.Columns.Add("SLNO").SetOrdinal(0) 'Added cloumn 'SLNO'
                    For i As Integer = 0 To dt.Rows.Count - 1
                        dt.Rows(i)("SLNO") = i + 1
                    Next 'Added on 09-Mar-2017
                    rptScreenedDetailsApproved.DataSource = dt
                    rptScreenedDetailsApproved.DataBind()
                Else
                    rptScreenedDetailsApproved.DataSource = Nothing
                    rptScreenedDetailsApproved.DataBind()
                    objGenfun.RunScript(Me, "ShowError('Warning','No approved list is avilable');", False)
                End If
            Else
                rptScreenedDetailsApproved.DataSource = Nothing
                rptScreenedDetailsApproved.DataBind()
                objGenfun.RunScript(Me, "ShowError('Warning','No approved list is avilable');", False)
            End If
        Catch ex As Exception
            Dim objGenfun As New GenFunction
            objGenfun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    Public Sub InitializeRPTcontainerRejected()
        Try
            Dim objBl As New BloodBankBLL
            Dim ds As New DataTable
            Dim objGenfun As New GenFunction
            ' Rejected rows are not filtered on BST_RECSTATUS, so every row returned for status
            ' "R" is numbered and shown.
            ds = objBl.GetScreenedInfo("", "", "", "", "", "", "", "R", Trim(Session("HoCode")))
            If ds.Rows.Count > 0 Then
                ' SLNO is added straight to the returned table, since no filtered copy is made
                ' here.
                ds.Columns.Add("SLNO").SetOrdinal(0) 'Added cloumn 'SLNO'
                For i As Integer = 0 To ds.Rows.Count - 1
                    ds.Rows(i)("SLNO") = i + 1
                Next 'Added on 09-Mar-2017
                rptScreenedDetailsRejected.DataSource = ds
                rptScreenedDetailsRejected.DataBind()
            Else
                rptScreenedDetailsRejected.DataSource = Nothing
                rptScreenedDetailsRejected.DataBind()
                objGenfun.RunScript(Me, "ShowError('Warning','No rejected list is avilable');", False)
            End If
        Catch ex As Exception
            Dim objGenfun As New GenFunction
            objGenfun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

#End Region

#Region "Code Methods"

    '**********************************************
    'Function name : InitializeContents
    'Created   	   : 09-03-2017
    'Purpose      	: For initializing  container
    'Parameters   	: none
    'Return value  : none
    '***********************************************
    Public Sub InitializeContents()
        Try

            ' Each loader catches its own exceptions, so a failure in one list does not stop the
            ' others. loadBloodDoctors has no handler of its own, so its errors end up in this
            ' catch.
            InitializeRPTcontainerPending()
            InitializeRPTcontainerApproved()
            InitializeRPTcontainerRejected()
            loadBloodDoctors()
        Catch ex As Exception
            Dim objGenfun As New GenFunction
            objGenfun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''*************************************************************
    ''Function name : RunScript
    ''Created   	   : 07-03-2016
    ''Purpose      	: For running javascript
    ''Parameters   	: Script, will the script tags needs to be added
    ''Return value  : none
    ''**************************************************************
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        ' With addScriptTag the script is deferred until the DOM is ready. Without it, the script
        ' runs where the block is emitted in the page.
        If addScriptTag Then
            Script = "$(document).ready(function() {   " + Script + "});"
        End If
        ' The key combines the current second with a random number because ScriptManager ignores a
        ' second block registered with the same type and key. Without that, repeated calls in one
        ' request, such as the pairs in Page_Load, would collide.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType, Date.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)

    End Sub

#Region "events"

    '**********************************************
    'Function name	: LNKapproveAll_Click
    'Created    	: 21-Mar-2017
    'Purpose      	: For selected all status As Approved
    'Parameters    	: sender, e
    'Return value  	: none
    '***********************************************
    Protected Sub LNKapproveAll_Click(sender As Object, e As EventArgs) Handles LNKapproveAll.Click
        ' This changes only the selection in each pending row's controls. Nothing is saved until
        ' btnRegistration_Click runs.
        For i As Integer = 0 To rptScreenedDetailsPending.Items.Count - 1
            If Not IsNothing(Request("Mode")) And Request("Mode") = "N" Then
                CType(rptScreenedDetailsPending.Items(i).FindControl("DRPstatus"), DropDownList).SelectedValue = "A"
            Else
                CType(rptScreenedDetailsPending.Items(i).FindControl("DRPapprovalstatus"), DropDownList).SelectedValue = "Approved"
            End If

            CType(rptScreenedDetailsPending.Items(i).FindControl("hidSelectedStatus"), HtmlInputHidden).Value = "Approved" 'Added on 06-Mar-17

        Next
    End Sub

    '**********************************************
    'Function name	: LNKrejectAll_Click
    'Created    	: 21-Mar-2017
    'Purpose      	: For selected all status As Rejected
    'Parameters    	: sender, e
    'Return value  	: none
    '***********************************************
    Protected Sub LNKrejectAll_Click(sender As Object, e As EventArgs) Handles LNKrejectAll.Click
        ' This uses the same pattern as approve all, with "R" in Mode "N" and "Rejected"
        ' otherwise.
        For i As Integer = 0 To rptScreenedDetailsPending.Items.Count - 1
            If Not IsNothing(Request("Mode")) And Request("Mode") = "N" Then
                CType(rptScreenedDetailsPending.Items(i).FindControl("DRPstatus"), DropDownList).SelectedValue = "R"
            Else
                CType(rptScreenedDetailsPending.Items(i).FindControl("DRPapprovalstatus"), DropDownList).SelectedValue = "Rejected"
            End If
            CType(rptScreenedDetailsPending.Items(i).FindControl("hidSelectedStatus"), HtmlInputHidden).Value = "Rejected" 'Added on 06-Mar-17
        Next
    End Sub


    '**********************************************
    'Function name	: LNKresetAll_Click
    'Created    	: 21-Mar-2017
    'Purpose      	: For selected all status As Pending
    'Parameters    	: sender, e
    'Return value  	: none
    '***********************************************
    Protected Sub LNKresetAll_Click(sender As Object, e As EventArgs) Handles LNKresetAll.Click
        ' Restores the first-load defaults, so a following btnRegistration_Click skips every row
        ' and reports no changes.
        For i As Integer = 0 To rptScreenedDetailsPending.Items.Count - 1
            If Not IsNothing(Request("Mode")) And Request("Mode") = "N" Then
                CType(rptScreenedDetailsPending.Items(i).FindControl("DRPstatus"), DropDownList).SelectedValue = "P"
            Else
                CType(rptScreenedDetailsPending.Items(i).FindControl("DRPapprovalstatus"), DropDownList).SelectedValue = "Pending"
            End If
            CType(rptScreenedDetailsPending.Items(i).FindControl("hidSelectedStatus"), HtmlInputHidden).Value = "Pending" 'Added on 06-Mar-17
        Next
    End Sub

    '**********************************************
    'Function name	: loadBloodDoctors
    'Created    	: 22-Mar-2017
    'Purpose      	: load all Blood bank doctors
    'Parameters    	: none
    'Return value  : none
    '***********************************************
    Public Sub loadBloodDoctors()
        Dim objBl As New BloodBankBLL
        Dim dt As New DataTable
        Dim DV_doctor As New DataView
        ' Doctors are fetched for the session's HoCode and sorted on the Dctr column of the
        ' returned view before binding.
        dt = objBl.GetBloodBankDoctors(Trim(Session("HoCode")))
        DV_doctor = dt.DefaultView
        DV_doctor.Sort = "Dctr asc"
        ' Clearing first keeps the entries from being duplicated when the list is rebound after a
        ' save.
        DRPdoctors.Items.Clear()
        DRPdoctors.DataSource = DV_doctor
        DRPdoctors.DataTextField = "DOC_NAME"
        DRPdoctors.DataValueField = "DO_CODE"
        DRPdoctors.DataBind()
        ' The placeholder sits at index 0, which is why btnRegistration_Click treats SelectedIndex
        ' 0 as no doctor chosen.
        DRPdoctors.Items.Insert(0, "--Select--")
    End Sub

    '**********************************************
    'Function name	: btnRegistration_Click
    'Created    	: 20-Mar-2017
    'Purpose      	: For save change status
    'Parameters    	: sender, e
    'Return value  	: none
    '***********************************************
    Protected Sub btnRegistration_Click(sender As Object, e As EventArgs) Handles btnRegistration.Click
        Try
            Dim doCode As String = ""
            Dim Reason As String = ""
            ' One doctor applies to every row saved in this click. With the placeholder selected,
            ' doCode stays empty and the updates still run.
            If DRPdoctors.SelectedIndex > 0 Then
                doCode = DRPdoctors.SelectedValue
            End If
            Dim objBl As New BloodBankBLL
            Dim activity As String = ""
            Dim savestatus As Boolean = False
            Dim strScreeningID As String
            ' savestatus becomes True once any single update returns True, so the success path is
            ' taken even if other rows returned False.
            For i As Integer = 0 To rptScreenedDetailsPending.Items.Count - 1
                If Not IsNothing(Request("Mode")) And Request("Mode") = "N" Then
                    activity = CType(rptScreenedDetailsPending.Items(i).FindControl("DRPstatus"), DropDownList).SelectedValue
                Else
                    activity = CType(rptScreenedDetailsPending.Items(i).FindControl("DRPapprovalstatus"), DropDownList).SelectedValue
                End If
                Dim Remarks As String
                ' Rows whose value is empty or Pending ("P" or "Pending") are skipped and never saved, so
                ' only rows moved off Pending reach the update.
                If activity.Length > 0 AndAlso Left(activity, 1).ToUpper <> "P" Then 'added on 03-Apr-18
                    ' The reason field is shown only in Mode "N".
                    If Not IsNothing(Request("Mode")) And Request("Mode") = "N" Then
                        ' In Mode "N" the reason comes from the row's txtReason input; in other
                        ' modes an empty reason is sent.
                        Reason = CType(rptScreenedDetailsPending.Items(i).FindControl("txtReason"), HtmlInputText).Value.Trim
                    Else
                        Reason = ""
                    End If

                    ' Remarks are read in both modes, together with the row's screening code from
                    ' its hidden field.
                    Remarks = CType(rptScreenedDetailsPending.Items(i).FindControl("txtRemarks"), HtmlTextArea).Value.Trim
                    strScreeningID = CType(rptScreenedDetailsPending.Items(i).FindControl("hidScreeningCode"), HtmlInputHidden).Value.Trim
                    Dim isUpdated As Boolean
                    ' Only the first letter is sent, so "Approved" and "A" both become "A", and
                    ' "Rejected" and "R" both become "R". This makes the two dropdown styles
                    ' equivalent on save.
                    Dim activityStatus As String = Left(activity, 1)
                    ' Mode from the query string is passed along unchanged with the row's
                    ' screening code, the shared doctor code, remarks and reason.
                    isUpdated = objBl.UpdateScreeningTestDoctorApproval(strScreeningID, activityStatus, doCode, Trim(Session("HoCode")), Request("Mode"), Remarks, Reason)
                    '----Updated on 09-Jan-18 For Appoval and regection process updation
                    If isUpdated = True And savestatus = False Then
                        savestatus = True
                    End If
                    '----Updated on 09-Jan-18 For Appoval and regection process updation
                End If
            Next
            ' This handler runs after Page_Load, so the visibility scripts already registered
            ' reflect the pending row count from before the save.
            If savestatus Then
                RunScript("ShowSuccess();", False)
                ' Rebinding all lists moves the updated rows out of the pending repeater and into
                ' the approved or rejected one, and resets the remaining pending rows to Pending.
                InitializeContents()
                RunScript("$('#btnRegistration').removeAttr('disabled');", True) ' added on 22-Mar-2017
            Else
                ' This branch is reached when no row was moved off Pending, or when every
                ' attempted update returned False.
                RunScript("ShowError('Warning','Sorry, No changes found to update status ');", False)
                RunScript("$('#btnRegistration').removeAttr('disabled');", True) ' added on 22-Mar-2017
            End If
        Catch ex As Exception
            Dim objGenfun As New GenFunction
            objGenfun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            ' A failed update stops the loop, so the rows after it are not saved.
            RunScript("ShowError('Warning','Sorry, the status could not be updated for every row');", False)
            ' The button is re-enabled in all three outcomes, including this failure path.
            RunScript("$('#btnRegistration').removeAttr('disabled');", True)
        End Try
    End Sub
#End Region

#End Region

End Class
