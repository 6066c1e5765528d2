Imports System.Data
Imports System.Web.Configuration
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Domain
    ' Lab results, read from the EMR database.
    Public Class LabResultBLL
        ' The patient's results of the tests that the doctor keeps as favourites, oldest collection first.
        Public Function FavouriteProcResult(ByVal doCode As String, ByVal ptNo As String) As DataTable
            Return GetTable("SELECT r.* FROM lab_result r JOIN favourite_test f ON f.pd_code = r.pd_code " &
                            "WHERE f.do_code = @p0 AND r.pt_no = @p1 ORDER BY r.bmd_coll", doCode, ptNo)
        End Function

        ' Runs a query whose values are passed as the parameters @p0, @p1, ...
        Public Shared Function GetTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim dt As New DataTable()
            Using cn As New NpgsqlConnection(WebConfigurationManager.ConnectionStrings("EMR").ConnectionString), cmd As New NpgsqlCommand(sql, cn)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("p" & i, values(i))
                Next
                Call New NpgsqlDataAdapter(cmd).Fill(dt)
            End Using
            Return dt
        End Function
    End Class
End Namespace
