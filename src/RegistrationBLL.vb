Namespace Cylaza.Mediware.CAS.Domain

    Public Class RegistrationBLL

        ' One row for each item of bill rp_slno of visit vsn_slno; the third argument selects nothing yet.
        Public Function OPRegistrationPrint(ByVal rp_slno As String, ByVal vsn_slno As String, ByVal third As String) As DataTable
            ' Returned even when nothing matches, then holding no rows.
            Dim dtRegRpt As New DataTable
            Using con As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString)
                ' Both keys are cast to text and compared as strings, so '7001' matches a stored
                ' 7001 but '07001' does not.
                Dim cmd As New NpgsqlCommand("SELECT * FROM bills JOIN visits USING (vsn_slno) JOIN patients USING (pt_no)" &
                    " JOIN bill_items USING (rp_slno) WHERE rp_slno::text = @rp_slno AND vsn_slno::text = @vsn_slno", con)
                cmd.Parameters.AddWithValue("rp_slno", rp_slno)
                cmd.Parameters.AddWithValue("vsn_slno", vsn_slno)
                Dim da As New NpgsqlDataAdapter(cmd)
                ' Fill opens the closed connection and closes it again itself, so no Open call is
                ' needed.
                da.Fill(dtRegRpt)
            End Using
            Return dtRegRpt
        End Function

    End Class

End Namespace
