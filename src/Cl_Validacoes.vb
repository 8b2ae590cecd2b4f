''' <summary>
''' Checks a salesperson code through Cl_Dados.LerComercial and returns ["1", name] when it is
''' found, or ["0"] otherwise.
''' </summary>
Public Class Cl_Validacoes
    Public Function Comerciais(sCod As String) As List(Of String)
        Dim res As New List(Of String)
        Dim dt As DataTable

        Dim D As New Cl_Dados

        dt = D.LerComercial(sCod)

        If dt.Rows.Count > 0 Then


            res.Add("1")
            res.Add(CStr(dt.Rows(0)("Nome")))
        Else
            res.Add("0")
        End If

        D = Nothing

        Return res

    End Function


End Class
