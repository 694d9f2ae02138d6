Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' Employees and nursing stations. An empty argument does not filter; a condition is
    ''' appended to the WHERE clause as given.
    ''' </summary>
    Public Class HouseKeepingBLL
        Public Function GetEmployee(moduleCode As String, employeeCode As String, condition As String) As DataTable
            Return DataAccess.GetTable("SELECT EMPCODE AS ""EMPCODE"", EMPNAME AS ""EMPNAME"" FROM EMPLOYEE " &
                                       "WHERE (@p0 = '' OR MODULE = @p0) AND (@p1 = '' OR EMPCODE = @p1) " & condition &
                                       " ORDER BY EMPNAME", moduleCode, employeeCode)
        End Function

        Public Function GetNursingStation(condition As String) As DataTable
            Return DataAccess.GetTable("SELECT NS_CODE AS ""NS_CODE"", NSC_DESC AS ""NSC_DESC"" FROM NURSINGSTATION " &
                                       "WHERE TRUE " & condition & " ORDER BY NSC_DESC")
        End Function
    End Class
End Namespace
