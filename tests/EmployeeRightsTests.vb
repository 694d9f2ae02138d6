Imports Xunit

' The tests share the served page and its database, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The jobs of the page, run through the served page as a browser runs them.</summary>
Public Class EmployeeRightsTests
    ''' <summary>Gives an employee exactly these bed, OPD-type and group rights.</summary>
    Friend Shared Sub SetRights(employee As String, beds As String, opds As String, groups As String)
        ' One batch empties the three rights tables for the employee, then refills each by
        ' selecting the master-table codes found in the comma-split list, which is bound as an
        ' array for ANY; a listed code missing from its master table is skipped.
        PageClient.Sql("DELETE FROM PFROOMRIGHTS WHERE em_code = @p0; DELETE FROM PFOPDRIGHTS WHERE em_code = @p0; DELETE FROM PFGROUPRIGHTS WHERE em_code = @p0;
            INSERT INTO PFROOMRIGHTS SELECT @p0, BD_CODE FROM BED WHERE BD_CODE = ANY(@p1);
            INSERT INTO PFOPDRIGHTS SELECT @p0, OPDC_CODE FROM OPDTYPE WHERE OPDC_CODE = ANY(@p2);
            INSERT INTO PFGROUPRIGHTS SELECT @p0, GR_CODE FROM PFGROUP WHERE GR_CODE = ANY(@p3)", employee, beds.Split(","c), opds.Split(","c), groups.Split(","c))
    End Sub

    Private Shared Function Rights(employee As String) As String
        ' Reads the three result sets in turn, each sorted, and joins them with commas in the
        ' fixed order beds, OPD types, groups; for example BD05, OP1 and G1 give "BD05,OP1,G1".
        Return String.Join(",", PageClient.Sql("SELECT BD_CODE FROM PFROOMRIGHTS WHERE em_code = @p0 ORDER BY 1;
            SELECT OPDC_CODE FROM PFOPDRIGHTS WHERE em_code = @p0 ORDER BY 1;
            SELECT GR_CODE FROM PFGROUPRIGHTS WHERE em_code = @p0 ORDER BY 1", employee))
    End Function

    Private Shared Function Ticked(page As PageClient, grid As String) As String()
        ' Texts of the rows whose box is ticked, in grid order.
        Return page.Rows(grid).Where(Function(r) r.Checked).Select(Function(r) r.Text).ToArray()
    End Function

    <Fact>
    Public Sub OpenPageListsEmployeesStationsOpdTypesAndGroups()
        Dim page = PageClient.Open()
        ' The expected list comes from the database: module PF ordered by name, with the
        ' placeholder option put first.
        Dim employees = PageClient.Sql("SELECT EMPNAME FROM EMPLOYEE WHERE MODULE = @p0 ORDER BY EMPNAME", "PF")
        employees.Insert(0, "--Select--")
        Assert.Equal(employees, page.Options("ddlEmployee").Select(Function(o) o.Text))
        Assert.Equal("E01", page.Options("ddlEmployee").Find(Function(o) o.Text = "Anna Berg").Value)
        Assert.Equal({"--Select--", "Ward A", "Ward B"}, page.Options("ddlNS").Select(Function(o) o.Text))
        Assert.Equal({"Cardiology", "General", "Pediatrics"}, page.Rows("grdOPD").Select(Function(r) r.Text))
        Assert.Equal({"Doctors", "Housekeeping", "Nursing"}, page.Rows("grdGroup").Select(Function(r) r.Text))
        ' With no employee chosen, every OPD and group row is listed but none is ticked.
        Assert.Empty(Ticked(page, "grdOPD"))
        Assert.Empty(Ticked(page, "grdGroup"))
    End Sub

    <Fact>
    Public Sub ChooseEmployeeShowsTheRightsHeHolds()
        SetRights("E01", "BD01,BD04", "OP2", "G2")
        Dim page = PageClient.Open().Choose("ddlEmployee", "E01")
        ' A bed row's text joins the station description and the bed number; both held beds come
        ' back ticked and no other rows appear.
        Assert.Equal({"Ward A A-101", "Ward B B-201"}, Ticked(page, "grdAssBeds"))
        Assert.Equal(2, page.Rows("grdAssBeds").Count)
        Assert.Equal({"Cardiology"}, Ticked(page, "grdOPD"))
        Assert.Equal({"Nursing"}, Ticked(page, "grdGroup"))
    End Sub

    <Fact>
    Public Sub ChooseStationListsItsBedsTheEmployeeLacks()
        SetRights("E01", "BD01", "", "")
        Dim page = PageClient.Open().Choose("ddlEmployee", "E01").Choose("ddlNS", "NS1")
        ' Ward A's beds without A-101, which E01 already holds as BD01.
        Assert.Equal({"A-102", "A-103"}, page.Rows("grdBed").Select(Function(r) r.Text))
    End Sub

    <Fact>
    Public Sub AddToListJoinsTickedBedsOnce()
        SetRights("E01", "BD01", "", "")
        Dim page = PageClient.Open().Choose("ddlEmployee", "E01").Choose("ddlNS", "NS1")
        page.Tick("grdBed", "A-102")
        page.Post("Button1")
        ' Adding only changes the page: the station resets and its bed grid empties, while the
        ' database stays untouched until save, as checked at the end.
        Assert.True(page.Shows("Info", "Beds Added."))
        Assert.Equal({"Ward A A-101", "Ward A A-102"}, page.Rows("grdAssBeds").Select(Function(r) r.Text))
        Assert.Equal("--Select--", page.Fields("ddlNS"))
        Assert.Empty(page.Rows("grdBed"))

        ' The same bed added again stays once; the list is not saved yet, so the station still offers it.
        page.Choose("ddlNS", "NS1").Tick("grdBed", "A-102")
        page.Post("Button1")
        Assert.Equal({"Ward A A-101", "Ward A A-102"}, page.Rows("grdAssBeds").Select(Function(r) r.Text))

        ' No bed ticked: nothing is added, though beds are listed already.
        page.Choose("ddlNS", "NS1").Post("Button1")
        Assert.True(page.Shows("Warning", "Beds are not selected."))
        Assert.False(page.Shows("Info", "Beds Added."))
        Assert.Equal(2, page.Rows("grdAssBeds").Count)
        Assert.Empty(page.Rows("grdBed"))
        ' Only BD01 is stored, since adding never saves.
        Assert.Equal("BD01", Rights("E01"))
    End Sub

    <Fact>
    Public Sub SaveMakesTheTickedRowsTheRights()
        SetRights("E02", "", "", "")
        Dim page = PageClient.Open().Choose("ddlEmployee", "E02").Choose("ddlNS", "NS2")
        page.Tick("grdBed", "B-202")
        page.Post("Button1")
        page.Tick("grdOPD", "General")
        page.Tick("grdGroup", "Doctors")
        page.Post("btnSave")
        Assert.True(page.Shows("Info", "Data Saved Successfully"))
        ' B-202 is stored as BD05, General as OP1 and Doctors as G1.
        Assert.Equal("BD05,OP1,G1", Rights("E02"))
        Assert.Equal({"Ward B B-202"}, Ticked(page, "grdAssBeds"))
        Assert.Equal({"General"}, Ticked(page, "grdOPD"))
        Assert.Equal("--Select--", page.Fields("ddlNS"))
        ' A bed right that cannot be stored: the error shows, and no success after it.
        PageClient.Sql("ALTER TABLE PFROOMRIGHTS ADD CONSTRAINT no_insert CHECK (false) NOT VALID")
        Try
            page.Post("btnSave")
        Finally
            ' Dropped in Finally so later tests can write to the table even when the post throws.
            PageClient.Sql("ALTER TABLE PFROOMRIGHTS DROP CONSTRAINT no_insert")
        End Try
        Assert.True(page.Shows("Error", "Failed to Fill Employees."))
        Assert.False(page.Shows("Info", "Data Saved Successfully"))
        ' The rights are unchanged because the failed save's delete was rolled back with its
        ' inserts.
        Assert.Equal("BD05,OP1,G1", Rights("E02"))
    End Sub

    <Fact>
    Public Sub SaveDropsTheRightsOfUntickedRows()
        SetRights("E03", "BD02,BD03", "OP1,OP3", "G1,G3")
        Dim page = PageClient.Open().Choose("ddlEmployee", "E03")
        ' Unticking A-102 (BD02), Pediatrics (OP3) and Doctors (G1) should leave BD03, OP1 and G3.
        page.Tick("grdAssBeds", "Ward A A-102", False)
        page.Tick("grdOPD", "Pediatrics", False)
        page.Tick("grdGroup", "Doctors", False)
        page.Post("btnSave")
        Assert.Equal("BD03,OP1,G3", Rights("E03"))
        ' The unticked bed leaves the assigned grid as well as the database.
        Assert.Equal({"Ward A A-103"}, page.Rows("grdAssBeds").Select(Function(r) r.Text))
    End Sub

    <Fact>
    Public Sub WithNoEmployeeStationAddAndSaveWarn()
        ' Choosing a station with no employee warns and resets the list instead of listing beds.
        Dim page = PageClient.Open().Choose("ddlNS", "NS1")
        Assert.True(page.Shows("Warning", "Please select Employee."))
        Assert.Equal("--Select--", page.Fields("ddlNS"))
        Assert.Empty(page.Rows("grdBed"))
        Assert.True(page.Post("Button1").Shows("Warning", "Please select Employee."))
        ' Captured so the test can show that the warned save changed nothing.
        Dim before As String = Rights("E01")
        Assert.True(page.Post("btnSave").Shows("Warning", "Please select Employee."))
        Assert.False(page.Shows("Info", "Data Saved Successfully"))
        Assert.Equal(before, Rights("E01"))
    End Sub

    <Fact>
    Public Sub FailingDataCallShowsItsMessageAndLogsIt()
        ' Under the site root src, this is the App_Data/ErrorLog.txt that AddToLogFile appends to.
        Dim log As String = IO.Path.Combine(PageClient.Root, "src", "App_Data", "ErrorLog.txt")
        ' Counting the existing lines lets the check below read only what this test appended.
        Dim lines As Integer = If(IO.File.Exists(log), IO.File.ReadAllLines(log).Length, 0)
        ' Renaming the table makes the page's employee query fail on load; the Finally restores it
        ' for the other tests.
        PageClient.Sql("ALTER TABLE EMPLOYEE RENAME TO EMPLOYEE_OFF")
        Try
            Dim page = PageClient.Open()
            Assert.True(page.Shows("Error", "Failed to Fill Employees."))
        Finally
            PageClient.Sql("ALTER TABLE EMPLOYEE_OFF RENAME TO EMPLOYEE")
        End Try
        Dim added As String = String.Join(vbLf, IO.File.ReadAllLines(log).Skip(lines))
        ' The new lines must hold the date stamp, the method name, PostgreSQL's missing-relation
        ' message and the page path.
        Assert.Matches("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d Method : fillEmployee .*relation ""employee"" does not exist.*/PF/EmployeeRights\.aspx", added)
    End Sub
End Class
