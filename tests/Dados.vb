' Cl_Dados and Cl_Validacoes on the test data (tests/dados.sql).
Imports VALSANOR.Tests.BaseDados

<Collection("BaseDados")>
Public Class Dados

    ''' <summary>
    ''' xUnit makes a new class instance for each test, so each test gets its own Cl_Dados.
    ''' </summary>
    Private ReadOnly d As New Cl_Dados

    <Fact>
    Public Sub LerCustos_SomaComSinalPorCentroEMes()
        ' Values are summed with their sign per centre and month: CC1 in January is 370 from two
        ' FT/A/12 lines and one NC/A/3, and 370 + 20 + 200 + 50 = 640.
        Assert.Equal({"CC1|Obras|1|370", "CC1|Obras|3|20", "CC2||1|200", "CC3|Loja|3|50"},
                     Linhas(d.LerCustos(2026), "CCusto", "NomeCCusto", "Mes", "Valor"))
    End Sub

    <Fact>
    Public Sub LerMovimentos_AnoOuMes_TodosOuUmCentro()
        ' Month 0 reads the whole year and "$$%$%%" reads every centre.
        Dim t = d.LerMovimentos(2026, 0, "$$%$%%")
        Assert.Equal({"CentroCusto", "Data", "IdDoc", "Artigo", "Descr", "Valor"}, t.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal({"CC1/Obras|10-01-2026|FT/A/12", "CC1/Obras|10-01-2026|FT/A/12", "CC1/Obras|20-01-2026|NC/A/3",
                      "CC1/Obras|05-03-2026|FT/A/13", "CC2/|10-01-2026|FT/A/12", "CC3/Loja|05-03-2026|FT/A/13"}, Linhas(t, "CentroCusto", "Data", "IdDoc"))
        ' The total equals the signed sum of LerCustos, so Valor here already carries the sign.
        Assert.Equal(640D, CDec(t.Compute("Sum(Valor)", "")))
        ' Month 3 and centre CC1 leave one row.
        Assert.Equal({"CC1/Obras|FT/A/13|20"}, Linhas(d.LerMovimentos(2026, 3, "CC1"), "CentroCusto", "IdDoc", "Valor"))
    End Sub

    <Fact>
    Public Sub ExisteTabela_VerdadeiroSoAntesDeCriaTabelas()
        Executa("drop table if exists isi_com_comissoescalculadas")
        ' The test expects True right after the table is dropped and False once CriaTabelas has
        ' run.
        Assert.True(d.ExisteTabela("isi_COM_ComissoesCalculadas"))
        d.CriaTabelas()
        Assert.False(d.ExisteTabela("isi_COM_ComissoesCalculadas"))
    End Sub

    <Fact>
    Public Sub Atualiza_isi_GcLin_LimpaTextoEPontoGuardaNumeros()
        Assert.True(d.Atualiza_isi_GcLin())
        ' Of the three lines of OR 5 and 6, the numeric values are kept and the others come back
        ' empty.
        Assert.Equal({"4|4", "|", "12|"}, Linhas(Consulta("select tampas, numpneus from u_isi_docgclin where tpdocum = 'OR' and nnumdoc in (5, 6) order by nnumdoc, numlinha"), "tampas", "numpneus"))
    End Sub

    Private Function Producao(ByVal cl1 As String, ByVal cl2 As String, ByVal v1 As String, ByVal v2 As String, ByVal marca As String, ByVal matricula As String, ByVal pendentes As Boolean) As String()
        ' Each case cleans u_isi_docgclin first, so it reads the same table whatever ran before.
        d.Atualiza_isi_GcLin()
        ' Results are sorted here so the asserts do not depend on query order; the fixed condition
        ' keeps OR documents only.
        Return Linhas(d.LerProducao("2026-01-05", "2026-01-31", cl1, cl2, v1, v2, marca, "", matricula, "", "", "", "", " and (c.Tpdoc= 'OR' )", pendentes), "Doc").OrderBy(Function(x) x).ToArray()
    End Function

    <Fact>
    Public Sub LerProducao_DatasClientesComerciaisLikePendentes()
        ' The bounds "0" to "zzzzz" take every client and salesperson, leaving only the date
        ' filter.
        Assert.Equal({"OR/2026/A/5/1", "OR/2026/A/5/2", "OR/2026/A/6/1", "OR/2026/A/9/1"}, Producao("0", "zzzzz", "0", "zzzzz", "", "", False))
        Assert.Equal({"OR/2026/A/6/1", "OR/2026/A/9/1"}, Producao("C2", "C2", "0", "zzzzz", "", "", False))
        Assert.Equal({"OR/2026/A/5/1", "OR/2026/A/5/2"}, Producao("0", "zzzzz", "V1", "V1", "", "", False))
        Assert.Equal({"OR/2026/A/5/1", "OR/2026/A/6/1"}, Producao("0", "zzzzz", "0", "zzzzz", "bmw", "", False))
        Assert.Equal({"OR/2026/A/5/2", "OR/2026/A/9/1"}, Producao("0", "zzzzz", "0", "zzzzz", "", "", True))
    End Sub

    <Fact>
    Public Sub LerProducao_MatriculaGuardaSoEssaMatricula()
        Assert.Equal({"OR/2026/A/6/1"}, Producao("0", "zzzzz", "0", "zzzzz", "", "ee-33-ff", False))
    End Sub

    <Fact>
    Public Sub LerGuias_LerGuia_LerGuia_Novo_AchamAsLinhasLigadas()
        ' These are the OR lines that guides of type GTC point back to in January.
        Assert.Equal({"OR|5|A|2026|1", "OR|9|A|2026|1"}, Linhas(d.LerGuias("2026-01-01", "2026-01-31", "0", "zzzzz", "0", "zzzzz", " and (c.Tpdoc= 'GTC' )"),
                                                               "OrDoc", "OrNum", "OrSerie", "OrAno", "OrLin").OrderBy(Function(x) x))
        Assert.Equal({"OR/2026/A/5/1|4"}, Linhas(d.LerGuia("OR", "A", 2026, 5, 1), "Doc", "NumJantes"))
        Assert.Equal({"GTC/2026/A/7|20-01-2026"}, Linhas(d.LerGuia_Novo("OR", "A", 2026, 5, 1), "Doc", "Data"))
    End Sub

    <Fact>
    Public Sub Comerciais_UmENomeOuZero()
        ' Lowercase "v1" still finds V1, and the answer is "1" followed by the name.
        Assert.Equal({"1", "Ana D'Abreu"}, New Cl_Validacoes().Comerciais("v1"))
        ' An unknown code answers the single element "0".
        Assert.Equal({"0"}, New Cl_Validacoes().Comerciais("V9"))
    End Sub

End Class
