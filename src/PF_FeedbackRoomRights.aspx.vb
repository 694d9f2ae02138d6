' Lets a user pick an employee and assign beds, OPD types and groups to them, reading and writing
' through PatientFeedBackBLL and HouseKeepingBLL. Picking an employee reloads that employee's
' assigned beds, OPD types and groups. Picking a nursing station lists that station's beds the
' employee does not yet have. Button1 merges the checked beds into the assigned-bed grid on the
' page only, and Save writes the checked rows of all three grids. Both drop-downs carry
' "--Select--" at index 0, so every handler treats index 0 as "nothing chosen".
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Cylaza.Sysatro.CAS.Domain

Public Class PF_FeedbackRoomRights
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Page fields are created fresh on every request, so nothing put in _dtMain survives a
    ''' postback.
    ''' </summary>
    Private _pfBll As New PatientFeedBackBLL
    Private _dtMain As New DataTable

    ''' <summary>
    ''' On the first load no employee is chosen yet, so fillOPDTypes and loadGroups fetch with empty
    ''' filters. fillEmployee must run before both because they read ddlEmployee.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            GetNursingStation()
            fillEmployee()
            loadGroups()
            fillOPDTypes()
        End If

        ' _dtMain is new on each request, so these columns are added on every load. Button1_Click
        ' fills rows in this column order: bed code, bed number, station text.
        If _dtMain.Columns.Count = 0 Then
            _dtMain.Columns.Add("BD_CODE")
            _dtMain.Columns.Add("BDC_NO")
            _dtMain.Columns.Add("NSC_DESC")
        End If
    End Sub

    ''' <summary>
    ''' When the query returns no rows the grid is not rebound, so it keeps whatever rows it showed
    ''' before.
    ''' </summary>
    Function fillOPDTypes() As Boolean
        Dim dt As New DataTable
        Try

            ' Index 0 is the inserted "--Select--" item, so only an index above 0 passes a real
            ' employee code.
            If ddlEmployee.SelectedIndex > 0 Then
                dt = _pfBll.GetOPDTypes(ddlEmployee.SelectedItem.Value, "")
            Else
                dt = _pfBll.GetOPDTypes("", "")
            End If

            If dt.Rows.Count > 0 Then
                grdOPD.DataSource = dt
                grdOPD.DataBind()
            End If
            fillOPDTypes = True
        Catch ex As Exception
            Call New GenFunction().AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            RunScript("ShowError('Error','Failed to Fill OPD Types.');")
            fillOPDTypes = False
        End Try
    End Function
    Private Function loadGroups() As Boolean
        Dim dt As New DataTable
        Try

            If ddlEmployee.SelectedIndex > 0 Then
                dt = _pfBll.GetAssignedGroups(ddlEmployee.SelectedItem.Value, "")
            Else
                dt = _pfBll.GetAssignedGroups("", "")
            End If


            ' Unlike fillOPDTypes, this grid is rebound even when the table is empty, so it clears
            ' when nothing comes back.
            grdGroup.DataSource = dt
            grdGroup.DataBind()

            loadGroups = True
        Catch ex As Exception
            Call New GenFunction().AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            RunScript("ShowError('Error','Failed to Fill Groups.');")
            loadGroups = False
        End Try
    End Function

    ''' <summary>
    ''' Loads the employee list with the "PF" filter.
    ''' </summary>
    Function fillEmployee() As Boolean
        Dim dt As New DataTable
        Dim house As New HouseKeepingBLL
        Try

            dt = house.GetEmployee("PF", "", "")

            If dt.Rows.Count > 0 And Not IsNothing(dt) Then
                ddlEmployee.DataSource = dt
                ddlEmployee.DataTextField = "EMPNAME"
                ddlEmployee.DataValueField = "EMPCODE"
                ddlEmployee.DataBind()
            End If
            ' The placeholder is inserted even when no employees load. Every SelectedIndex > 0
            ' check in the page depends on it sitting at index 0.
            ddlEmployee.Items.Insert(0, "--Select--")
            fillEmployee = True
        Catch ex As Exception
            Call New GenFunction().AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            RunScript("ShowError('Error','Failed to Fill Employees.');")
            fillEmployee = False
        End Try
    End Function
    Function GetNursingStation() As Boolean
        Try
            Dim dt As DataTable
            Dim House As New HouseKeepingBLL

            dt = House.GetNursingStation("")
            ddlNS.DataSource = dt
            ddlNS.DataValueField = "NS_CODE"
            ddlNS.DataTextField = "NSC_DESC"
            ddlNS.DataBind()
            ddlNS.Items.Insert(0, "--Select--")
            ' Mono re-applies a posted index after DataBind; this puts the list back on "--Select--".
            ddlNS.SelectedIndex = 0
            GetNursingStation = True
        Catch ex As Exception
            Call New GenFunction().AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            RunScript("ShowError('Error','Failed to Load Nursing Stations.');")
            GetNursingStation = False
        End Try
    End Function
    ''' <summary>
    ''' Wraps a script in a jQuery ready handler when addScriptTag is set, then registers it as a
    ''' client script block.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ' The key joins a timestamp to the second with a Rnd value. Two calls in the same request
        ' in the same second then get different keys, so neither block is dropped as a duplicate
        ' registration.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub
    ''' <summary>
    ''' Lists the station's beds, leaving out any bed already in PFROOMRIGHTS for the chosen
    ''' employee.
    ''' </summary>
    Protected Sub ddlNS_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlNS.SelectedIndexChanged
        Try
            Dim dt As New DataTable

            If ddlEmployee.SelectedIndex > 0 Then
                ' Single quotes in both values are doubled so they stay inside the SQL string
                ' literals.
                dt = _pfBll.GetBedDet("", "", " AND BED.NS_CODE='" & ddlNS.SelectedItem.Value.Replace("'", "''") & "' AND BD_CODE not in " &
                                      "  (select BD_CODE from PFROOMRIGHTS  where em_code='" & ddlEmployee.SelectedItem.Value.Replace("'", "''") & "') ")
                If dt.Rows.Count > 0 Then
                    grdBed.DataSource = dt
                    grdBed.DataBind()
                Else
                    grdBed.DataSource = Nothing
                    grdBed.DataBind()
                End If
            Else
                RunScript("ShowError('Warning','Please select Employee.');")
                ddlEmployee.Focus()
                ' Rebinding the list puts the station back on "--Select--" until an employee is
                ' chosen.
                GetNursingStation()
            End If
        Catch ex As Exception
            Call New GenFunction().AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            RunScript("ShowError('Error','Failed to Load Nursing Stations.');")
        End Try
    End Sub

    ''' <summary>
    ''' Beds and OPD types are saved in that order. Each step catches its own errors, so a failure in
    ''' one does not stop the other. Groups, whose step shows the success message, are saved only when
    ''' both succeeded.
    ''' </summary>
    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If ddlEmployee.SelectedIndex > 0 Then
            ' VB's And does not short-circuit, so the OPD step runs even when the bed step returns
            ' False.
            If AssignBedToEmployee() And AssignOPDToEmployee() Then
                AssignGroupToEmployee()
            End If
            If ddlNS.SelectedIndex > 0 Then
                ddlNS.SelectedIndex = 0
            End If

            ' This clears the available-bed grid. BedFill then reloads the assigned beds and OPD
            ' types from stored data, so anything merged by Button1 but not saved is dropped.
            _dtMain = Nothing
            grdBed.DataSource = _dtMain
            grdBed.DataBind()

            BedFill()
        Else
            RunScript("ShowError('Warning','Please select Employee.');")
            ddlEmployee.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Sends the first data key of each checked assigned-bed row. When the grid has no rows, no BLL
    ''' call is made and the step still returns True.
    ''' </summary>
    Function AssignBedToEmployee() As Boolean
        Dim ars As New ArrayList
        Try

            If grdAssBeds.Rows.Count > 0 Then
                For i As Integer = 0 To grdAssBeds.Rows.Count - 1
                    Dim chk As CheckBox = DirectCast(grdAssBeds.Rows(i).FindControl("chkAssBedNo"), CheckBox)
                    If chk.Checked Then
                        ars.Add(grdAssBeds.DataKeys(i).Values(0).ToString)
                    End If
                Next
                If Not _pfBll.AssignBedToEmployee(ddlEmployee.SelectedItem.Value, ars) Then
                    RunScript("ShowError('Error','Failed to Save Beds.');")
                    Return False
                End If

            End If


            AssignBedToEmployee = True
        Catch ex As Exception
            Call New GenFunction().AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            RunScript("ShowError('Error','Failed to Fill Employees.');")
            AssignBedToEmployee = False
        End Try
    End Function
    Function AssignOPDToEmployee() As Boolean
        Dim ars As New ArrayList
        Try

            If grdOPD.Rows.Count > 0 Then
                For i As Integer = 0 To grdOPD.Rows.Count - 1
                    Dim chk As CheckBox = DirectCast(grdOPD.Rows(i).FindControl("chkOpd"), CheckBox)
                    If chk.Checked Then
                        ' The OPD grid has a single data key, read through Value, while the bed
                        ' grids use Values(0).
                        ars.Add(grdOPD.DataKeys(i).Value.ToString)
                    End If
                Next
                If Not _pfBll.AssignOPDToEmployee(ddlEmployee.SelectedItem.Value, ars) Then
                    RunScript("ShowError('Error','Failed to Save OPD Types.');")
                    Return False
                End If

            End If


            AssignOPDToEmployee = True
        Catch ex As Exception
            Call New GenFunction().AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            RunScript("ShowError('Error','Failed to Fill Employees.');")
            AssignOPDToEmployee = False
        End Try
    End Function
    Function AssignGroupToEmployee() As Boolean
        Dim ars As New ArrayList
        Try

            ' The success message comes only from here. When the group grid is empty, the beds and
            ' OPD types still save but no message is shown.
            If grdGroup.Rows.Count > 0 Then
                For i As Integer = 0 To grdGroup.Rows.Count - 1
                    Dim chk As CheckBox = DirectCast(grdGroup.Rows(i).FindControl("chkgroup"), CheckBox)
                    If chk.Checked Then
                        ars.Add(grdGroup.DataKeys(i).Value.ToString)
                    End If
                Next
                If _pfBll.AssignGroupToEmployee(ddlEmployee.SelectedItem.Value, ars) Then
                    RunScript("ShowError('Info','Data Saved Successfully')")
                Else
                    RunScript("ShowError('Error','Failed to Save Groups.');")
                    Return False
                End If
            End If


            AssignGroupToEmployee = True
        Catch ex As Exception
            Call New GenFunction().AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            RunScript("ShowError('Error','Failed to Fill Employees.');")
            AssignGroupToEmployee = False
        End Try
    End Function
    ''' <summary>
    ''' Runs after an employee change and after Save. It rebinds the assigned beds and, through
    ''' fillOPDTypes, the OPD grid for the chosen employee.
    ''' </summary>
    Function BedFill() As Boolean
        Dim dt As New DataTable
        If ddlEmployee.SelectedIndex > 0 Then

            dt = _pfBll.GetAssignedBeds(ddlEmployee.SelectedItem.Value, "")
            grdAssBeds.DataSource = dt
            grdAssBeds.DataBind()

            fillOPDTypes()
        End If

    End Function
    Protected Sub ddlEmployee_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlEmployee.SelectedIndexChanged
        BedFill()
        loadGroups()
    End Sub
    ''' <summary>
    ''' Rebuilds the assigned-bed list on the page only; nothing is saved until btnSave.
    ''' </summary>
    Protected Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim ars As New ArrayList
        If ddlEmployee.SelectedIndex > 0 Then
            If grdBed.Rows.Count > 0 Then

                ' The grid's current rows are copied in first, using their three data keys,
                ' because _dtMain starts empty on every postback.
                For i As Integer = 0 To grdAssBeds.Rows.Count - 1
                    _dtMain.Rows.Add(grdAssBeds.DataKeys(i).Values(0).ToString, grdAssBeds.DataKeys(i).Values(1).ToString, grdAssBeds.DataKeys(i).Values(2).ToString)
                Next

                For i As Integer = 0 To grdBed.Rows.Count - 1
                    Dim chk As CheckBox = DirectCast(grdBed.Rows(i).FindControl("chkBedNo"), CheckBox)
                    If chk.Checked Then
                        ars.Add(grdBed.DataKeys(i).Values(0).ToString)
                        ' Duplicates are skipped by code. Example: assigned beds A and B, with B
                        ' and C checked, gives _dtMain A, B, C. ars still holds B and C, so the
                        ' count is 2 and "Beds Added" shows.
                        If _dtMain.Select("[BD_CODE]='" & grdBed.DataKeys(i).Values(0).ToString & "'").Count = 0 Then
                            ' New rows take the station column from the selected station's text.
                            _dtMain.Rows.Add(grdBed.DataKeys(i).Values(0).ToString, grdBed.DataKeys(i).Values(1).ToString, ddlNS.SelectedItem.Text)
                        End If
                    End If
                Next


                If ars.Count > 0 Then
                    grdAssBeds.DataSource = _dtMain
                    grdAssBeds.DataBind()
                    RunScript("ShowError('Info','Beds Added.');")
                Else
                    RunScript("ShowError('Warning','Beds are not selected.');")
                End If
                If ddlNS.SelectedIndex > 0 Then
                    ddlNS.SelectedIndex = 0
                End If
                grdBed.DataSource = Nothing
                grdBed.DataBind()
            Else
                RunScript("ShowError('Warning','Beds are not selected.');")
            End If
            ' Resets the client-side select-all label and unchecks the checkboxes with the
            ' CheckAllRooms class once the bed grid is emptied.
            RunScript(" $('#lblRoomSelectAll').text('select All');$('.CheckAllRooms').prop('checked','')")
        Else
            RunScript("ShowError('Warning','Please select Employee.');")
            ddlEmployee.Focus()
        End If
    End Sub

End Class
