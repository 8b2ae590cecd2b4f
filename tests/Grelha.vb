' What the grid shows on each screen, through the screens' own code: ANO and its double-click into
' the detail, PROD with its filter bar and Terminadas, COMISS grouped by period and salesperson.
Imports System.Reflection
Imports Syncfusion.Windows.Forms.Grid.Grouping

<Collection("BaseDados")>
Public Class Grelha

    ''' <summary>Each row the grid shows, its texts joined by "|".</summary>
    Private Shared Function Mostradas(ByVal g As GridGroupingControl) As String()
        Return g.ShownRows().Select(Function(r) String.Join("|", r.Texts)).ToArray()
    End Function

    <Fact>
    Public Sub MapaAnual_UmaLinhaPorCentroComTotalELinhaDeTotais()
        Using f As New MapaAnual
            f.Tb_Ano.Text = "2026"
            f.CriaDataTable()
            f.Processar()
            Assert.Equal({"C.Custo|Nome Centro Custo|Jan|Fev|Mar|Abr|Mai|Jun|Jul|Ago|Set|Out|Nov|Dez|Total",
                          "CC1|Obras|370,00||20,00||||||||||390,00",
                          "CC2||200,00||||||||||||200,00",
                          "CC3|Loja|||50,00||||||||||50,00",
                          "Totais||570,00||70,00||||||||||640,00"}, Mostradas(f.Grid))
        End Using
    End Sub

    ''' <summary>Double-clicks the cell as a user would and answers the detail's month, centre and rows.</summary>
    Private Shared Function Detalhe(ByVal f As MapaAnual, ByVal linha As Integer, ByVal coluna As Integer) As String()
        Dim vista = f.Grid.Controls.OfType(Of DataGridView)().Single()
        vista.CurrentCell = vista.Rows(linha).Cells(coluna)
        Dim visto As String() = Nothing
        Dim relogio As New Timer With {.Interval = 100}
        AddHandler relogio.Tick, Sub()
                                     Dim d = Application.OpenForms.OfType(Of FrmMapaDetalhe)().FirstOrDefault()
                                     If d Is Nothing Then Return
                                     relogio.Stop()
                                     visto = {d.inMes & " " & d.inCusto}.Concat(Mostradas(d.Grid)).ToArray()
                                     d.Close()
                                 End Sub
        relogio.Start()
        GetType(DataGridView).GetMethod("OnCellDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(vista, {New DataGridViewCellEventArgs(coluna, linha)})
        relogio.Dispose()
        Return visto
    End Function

    <Fact>
    Public Sub MapaAnual_DuploCliqueAbreODetalheDoCentroEMes()
        Using f As New MapaAnual, janela As New Form With {.Width = 1400}
            f.Tb_Ano.Text = "2026"
            f.CriaDataTable()
            f.Processar()
            janela.Controls.Add(f.Grid)
            janela.Show()
            Application.DoEvents()
            ' A month cell of a centre: that centre and month, grouped under the centre with its total.
            Assert.Equal({"3 CC1", "Data|Id.Doc|Artigo|Descritivo|Valor", "C.Custo: CC1/Obras - 1 Items||||",
                          "05-03-2026|FT/A/13|ART1|Jantes|20,00", "Totais||||20,00", "Totais||||20,00"}, Detalhe(f, 0, 4))
            ' The description column: the whole year of that centre.
            Assert.Equal("0 CC3", Detalhe(f, 2, 1)(0))
            ' The Totais row: every centre, in that month.
            Dim todos = Detalhe(f, 3, 2)
            Assert.Equal("1 $$%$%%", todos(0))
            Assert.Equal({"C.Custo: CC1/Obras - 3 Items||||", "Totais||||370,00", "C.Custo: CC2/ - 1 Items||||", "Totais||||200,00", "Totais||||570,00"},
                         todos.Where(Function(l) l.StartsWith("C.Custo") OrElse l.StartsWith("Totais")))
        End Using
    End Sub

    <Fact>
    Public Sub MapaProducao_TotaisBarraDeFiltroETerminadas()
        Using f As New FrmMapaProducao
            f.Show()
            f.dtp_PrData.Value = #1/1/2026#
            f.dtp_UltData.Value = #12/31/2026#
            f.bt_Atual.PerformClick()
            Application.DoEvents()
            Dim linhas = Mostradas(f.Grid)
            Assert.Equal(10, linhas.Length)
            Assert.Equal("Totais||||||14|610,00|||||||16|4|2|", linhas.Last())
            ' The filter bar keeps the records whose Marca starts with the text typed, and the totals follow.
            Dim marca = Function() f.Grid.Controls.OfType(Of Panel)().Single().Controls.Cast(Of Control)().Single(Function(c) CStr(c.Tag) = "Marca")
            marca().Text = "au"
            linhas = Mostradas(f.Grid)
            Assert.Equal(4, linhas.Length)
            Assert.Equal("Totais||||||3|110,00||||||||||", linhas.Last())
            ' A new Atualizar empties the filter bar along with its filters.
            f.bt_Atual.PerformClick()
            Application.DoEvents()
            Assert.Equal({"", "10"}, {marca().Text, CStr(Mostradas(f.Grid).Length)})
            ' Terminadas: the finished guides' orders, by date; a list of guide types that ends in a comma reads the same.
            Dim ini = File.ReadAllText(BaseDados.FicheiroIni)
            File.WriteAllText(BaseDados.FicheiroIni, ini.Replace("GuiasTerminadas=GTC", "GuiasTerminadas=GTC,"))
            Try
                f.Cb_Terminadas.Checked = True
                f.bt_Atual.PerformClick()
            Finally
                File.WriteAllText(BaseDados.FicheiroIni, ini)
            End Try
            Assert.Equal({"05-01-2026|20-01-2026|OR/2026/A/5/1", "15-01-2026|20-01-2026|OR/2026/A/9/1"},
                         f.Grid.ShownRows().Where(Function(r) r.Record IsNot Nothing).Select(Function(r) String.Join("|", r.Texts.Take(3))))
        End Using
    End Sub

    <Fact>
    Public Sub MapaComissoes_AgrupadoPorPeriodoEComercialComTotais()
        Using f As New frmMapaComissoes
            f.CarregaGrelhaImp(Comissoes.Processa(f, 1, 3, True))
            Assert.Equal({"Período: 2026/01 - 3 Items", "Comercial: V1/Ana D'Abreu - 1 Items", "Recolha", "Total", "Comercial: V2/Rui - 2 Items",
                          "Recolha", "Recolha", "Total", "Total", "Período: 2026/02 - 1 Items", "Comercial: V1/Ana D'Abreu - 1 Items", "Recolha", "Total", "Total", "Total"},
                         f.GrelhaImp.ShownRows().Skip(1).Select(Function(r) r.Texts(0)))
            Assert.Equal({"4,00", "10,00", "3,00", "9,00", "7,00", "19,00", "1,00", "0,00", "1,00", "0,00", "8,00", "19,00"},
                         f.GrelhaImp.ShownRows().Where(Function(r) r.Summary IsNot Nothing).SelectMany(Function(r) {r.Texts(5), r.Texts(9)}))
        End Using
    End Sub

End Class
