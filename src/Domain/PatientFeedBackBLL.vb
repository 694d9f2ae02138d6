Imports Npgsql

Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' The beds, OPD types and groups whose patient feedback an employee handles. An empty
    ''' argument does not filter; a condition is appended to the WHERE clause as given.
    ''' </summary>
    Public Class PatientFeedBackBLL
        ''' <summary>
        ''' Shared by both bed queries so the two grids get the same three columns; the quoted
        ''' aliases keep the upper-case names, since PostgreSQL folds unquoted identifiers to lower
        ''' case.
        ''' </summary>
        Private Const BedColumns As String = "SELECT BED.BD_CODE AS ""BD_CODE"", BED.BDC_NO AS ""BDC_NO"", NURSINGSTATION.NSC_DESC AS ""NSC_DESC"" "

        Public Function GetBedDet(bedCode As String, stationCode As String, condition As String) As DataTable
            Return DataAccess.GetTable(BedColumns & "FROM BED JOIN NURSINGSTATION ON NURSINGSTATION.NS_CODE = BED.NS_CODE " &
                                       "WHERE (@p0 = '' OR BED.BD_CODE = @p0) AND (@p1 = '' OR BED.NS_CODE = @p1) " & condition &
                                       " ORDER BY BED.BDC_NO", bedCode, stationCode)
        End Function

        ''' <summary>
        ''' Inner joins leave out a right whose bed or station row is missing; rows sort by station
        ''' description, then bed number, so Ward A A-101 comes before Ward B B-201.
        ''' </summary>
        Public Function GetAssignedBeds(employeeCode As String, condition As String) As DataTable
            Return DataAccess.GetTable(BedColumns & "FROM PFROOMRIGHTS JOIN BED ON BED.BD_CODE = PFROOMRIGHTS.BD_CODE " &
                                       "JOIN NURSINGSTATION ON NURSINGSTATION.NS_CODE = BED.NS_CODE " &
                                       "WHERE PFROOMRIGHTS.em_code = @p0 " & condition &
                                       " ORDER BY NURSINGSTATION.NSC_DESC, BED.BDC_NO", employeeCode)
        End Function

        ''' <summary>All OPD types; status is True where the employee holds the type.</summary>
        Public Function GetOPDTypes(employeeCode As String, condition As String) As DataTable
            ' Every OPD type is listed, held or not; the correlated EXISTS gives each row a
            ' boolean, so the employee's types come back True among the rest.
            Return DataAccess.GetTable("SELECT OPDC_CODE AS ""OPDC_CODE"", OPDC_DESC AS ""OPDC_DESC"", " &
                                       "EXISTS (SELECT 1 FROM PFOPDRIGHTS WHERE PFOPDRIGHTS.em_code = @p0 AND PFOPDRIGHTS.OPDC_CODE = OPDTYPE.OPDC_CODE) AS status " &
                                       "FROM OPDTYPE WHERE TRUE " & condition & " ORDER BY OPDC_DESC", employeeCode)
        End Function

        ''' <summary>All groups; status is True where the employee holds the group.</summary>
        Public Function GetAssignedGroups(employeeCode As String, condition As String) As DataTable
            Return DataAccess.GetTable("SELECT GR_CODE AS ""GR_CODE"", GRC_DESC AS ""GRC_DESC"", " &
                                       "EXISTS (SELECT 1 FROM PFGROUPRIGHTS WHERE PFGROUPRIGHTS.em_code = @p0 AND PFGROUPRIGHTS.GR_CODE = PFGROUP.GR_CODE) AS status " &
                                       "FROM PFGROUP WHERE TRUE " & condition & " ORDER BY GRC_DESC", employeeCode)
        End Function

        ''' <summary>
        ''' The table and column names are fixed in these three wrappers, and ReplaceRights builds
        ''' its SQL from them.
        ''' </summary>
        Public Function AssignBedToEmployee(employeeCode As String, codes As ArrayList) As Boolean
            Return ReplaceRights("PFROOMRIGHTS", "BD_CODE", employeeCode, codes)
        End Function

        Public Function AssignOPDToEmployee(employeeCode As String, codes As ArrayList) As Boolean
            Return ReplaceRights("PFOPDRIGHTS", "OPDC_CODE", employeeCode, codes)
        End Function

        Public Function AssignGroupToEmployee(employeeCode As String, codes As ArrayList) As Boolean
            Return ReplaceRights("PFGROUPRIGHTS", "GR_CODE", employeeCode, codes)
        End Function

        ''' <summary>
        ''' The employee's rows in the rights table become exactly the given codes, in one transaction.
        ''' </summary>
        Private Function ReplaceRights(table As String, codeColumn As String, employeeCode As String, codes As ArrayList) As Boolean
            ' If any statement throws, Commit is skipped and disposing the uncommitted transaction
            ' rolls it back, so the employee keeps the earlier rows.
            Using connection As NpgsqlConnection = DataAccess.Connect(), transaction As NpgsqlTransaction = connection.BeginTransaction()
                ' Deleting every old row first is what drops rights whose boxes were unticked;
                ' with an empty list the employee ends with none.
                DataAccess.Command("DELETE FROM " & table & " WHERE em_code = @p0", connection, employeeCode).ExecuteNonQuery()
                For Each code As String In codes
                    DataAccess.Command("INSERT INTO " & table & " (em_code, " & codeColumn & ") VALUES (@p0, @p1)", connection, employeeCode, code).ExecuteNonQuery()
                Next
                ' Commit comes only after the last insert, so a failing insert leaves neither the
                ' delete nor the earlier inserts in place.
                transaction.Commit()
            End Using
            ' Failure arrives as an exception rather than False, so callers must catch it.
            Return True
        End Function
    End Class
End Namespace
