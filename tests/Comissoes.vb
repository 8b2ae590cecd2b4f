' Commissions through frmMapaComissoes' own ProcessarRecolhas, ProcessarGuias and ProcessarRecibos,
' after the deletion that Processamento does on its confirmation, read back by LerComissoes_Imp;
' what a narrower salesperson range stores, and a deletion that fails; and the first start with no .isi file.
Imports Npgsql
Imports VALSANOR.Tests.BaseDados

''' <summary>
''' These tests change isi_COM_ComissoesCalculadas, mySession and the PUBLIC variable, which other
''' tests in the same collection also read, so they must not run alongside them.
''' </summary>
<Collection("BaseDados")>
Public Class Comissoes

    ''' <summary>Shows the screen and does what Processamento does on its confirmation, for 2026
    ''' from iMesI to iMesF; answers the stored commissions as LerComissoes_Imp reads them.</summary>
    Friend Shared Function Processa(ByVal f As frmMapaComissoes, ByVal iMesI As Short, ByVal iMesF As Short, ByVal bRecolhas As Boolean) As DataTable
        ' Show runs the form's Load, which sets mySession again from the .isi file; the year and
        ' month choices are made after it.
        f.Show()
        f.cb_Ano.SelectedItem = CShort(2026)
        ' The month combos are zero-based, so month 1 is index 0 and month 12 is index 11.
        f.cb_Mes_I.SelectedIndex = iMesI - 1
        f.Cb_Mes_F.SelectedIndex = iMesF - 1
        Dim c As New Cl_Comissoes
        ' The salesperson range comes from whatever Tb_Com_I and Tb_Com_F hold, so a caller that
        ' fills them first narrows both this deletion and the read below; deleting first keeps a
        ' second run from adding to the stored rows.
        c.ApagarComissoesCalculadas(iMesI, iMesF, 2026, f.Tb_Com_I.Text, f.Tb_Com_F.Text)
        ' In a single-line If, everything after Else belongs to the Else branch, so ProcessarGuias
        ' and ProcessarRecibos both run only when bRecolhas is False.
        If bRecolhas Then f.ProcessarRecolhas() Else f.ProcessarGuias() : f.ProcessarRecibos()
        ' LerComissoes_Imp takes the year before the months, while ApagarComissoesCalculadas above
        ' takes the months before the year.
        Return c.LerComissoes_Imp(2026, iMesI, iMesF, f.Tb_Com_I.Text, f.Tb_Com_F.Text)
    End Function

    ''' <summary>
    ''' This overload owns the form; the Using still disposes it after the Return.
    ''' </summary>
    Private Shared Function Processa(ByVal iMesI As Short, ByVal iMesF As Short, ByVal bRecolhas As Boolean) As DataTable
        Using f As New frmMapaComissoes
            Return Processa(f, iMesI, iMesF, bRecolhas)
        End Using
    End Function

    <Fact>
    Public Sub Recolhas_JantesVezesTaxaDoTipoDeCliente_SemDobrarAoRepetir()
        ' The first run stores the commissions and the asserted second run deletes and recomputes
        ' them, so the expected four rows show nothing doubled: 4 jantes at 2.5 give 10, 1 at 3
        ' gives 3, 2 at 3 give 6, and 1 at 0 gives 0.
        Processa(1, 3, True)
        Assert.Equal({"2026/01|V1/Ana D'Abreu|Recolha|OR A/5|4|2.5|10", "2026/01|V2/Rui|Recolha|OR A/9|1|3|3",
                      "2026/01|V2/Rui|Recolha|OR A/6|2|3|6", "2026/02|V1/Ana D'Abreu|Recolha|OR A/7|1|0|0"},
                     Linhas(Processa(1, 3, True), "Periodo", "Comercial", "Tipo", "IdDoc", "NoJantes", "ComUnit", "Comissao"))
    End Sub

    <Fact>
    Public Sub Recibos_GuiasEPagamentosDasFaturasPorOrigem()
        ' Commission against value: 15 of 300 and 2.5 of 50 and 5 of 100 are 5%, and 4 of 40 is
        ' 10%; Doc stays empty on the row without a linked receipt.
        Assert.Equal({"2026/01|V1/Ana D'Abreu|Recibo|OR A/5|05-01-2026|GTC/7/A/2026|300|15", "2026/01|V2/Rui|Recibo|OR A/9|15-01-2026||40|4",
                      "2026/03|V1/Ana D'Abreu|Recibo|||REC/2026/A/1-FT/2026/A/12|50|2.5", "2026/03|V1/Ana D'Abreu|Recibo|GTC A/7|20-01-2026|REC/2026/A/1-FT/2026/A/12|100|5"},
                     Linhas(Processa(1, 3, False), "Periodo", "Comercial", "Tipo", "IdDoc", "Data", "Doc", "Valor", "Comissao"))
    End Sub

    <Fact>
    Public Sub IntervaloDeComerciais_SoGravaOsDoIntervalo_IgualAoRepetir()
        ' Starting empty means the rows read back come from this test only.
        Executa("delete from isi_COM_ComissoesCalculadas")
        For Each bRecolhas In {True, False}
            Dim guardadas As String() = Nothing
            For i = 1 To 2
                Using f As New frmMapaComissoes
                    f.Show()
                    f.Tb_Com_I.Text = "V1"
                    ' The second time the range ends in V1', a quote that stays text.
                    f.Tb_Com_F.Text = If(i = 1, "V1", "V1'")
                    ' Processa sets only the year and months, so the range typed above stays in
                    ' force.
                    Processa(f, 1, 3, bRecolhas)
                End Using
                ' The fixed order lets the two runs be compared row by row.
                Dim agora = Linhas(Consulta("select * from isi_COM_ComissoesCalculadas order by Tipo, IdDoc, Doc"), "Vendedor", "Tipo", "IdDoc", "Doc")
                ' The second run must store exactly what the first did, so the wider bound V1'
                ' added no other salesperson and the repeat duplicated nothing.
                If i = 2 Then Assert.Equal(guardadas, agora)
                guardadas = agora
            Next
            Assert.NotEmpty(guardadas)
            Assert.All(guardadas, Sub(l) Assert.StartsWith("V1|", l))
        Next
        ' A deletion that fails (the rows locked by another session past the command timeout)
        ' answers False, and Processamento then writes nothing.
        Dim sAntes = mySession.ConnectionString
        Using cn As New NpgsqlConnection(Ligacao)
            cn.Open()
            ' FOR UPDATE on a second connection locks every stored row until the transaction is
            ' disposed without a commit, which rolls it back.
            Using tr = cn.BeginTransaction(), cmd As New NpgsqlCommand("select * from isi_com_comissoescalculadas for update", cn, tr)
                cmd.ExecuteNonQuery()
                ' One second replaces Npgsql's default command timeout of 30 seconds, so the
                ' blocked deletion gives up quickly.
                mySession.ConnectionString = sAntes & ";Command Timeout=1"
                Try
                    Assert.False(New Cl_Comissoes().ApagarComissoesCalculadas(1, 3, 2026, "V1", "V1"))
                Finally
                    ' Restored in Finally so later tests get the normal connection string even
                    ' when the assert fails.
                    mySession.ConnectionString = sAntes
                End Try
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Periodos_OutubroADezembro()
        ' Months 10 to 12 map to combo indexes 9 to 11 and give two-digit periods.
        Assert.Equal({"2026/10", "2026/11", "2026/12"}, Linhas(Processa(10, 12, True), "Periodo"))
    End Sub

    <Fact>
    Public Sub PrimeiroArranque_DialogoEscreveOIsiELiga()
        ' A folder of its own with no .isi file; deleting a leftover from an earlier run makes
        ' sure the first-start dialog appears.
        Dim publico = BaseDados.Publico & "_arranque"
        If Directory.Exists(publico) Then Directory.Delete(publico, True)
        Environment.SetEnvironmentVariable("PUBLIC", publico)
        ' A WinForms timer ticks through the message loop that the modal dialog runs, so it can
        ' fill the dialog while f.Show is still blocked.
        Dim relogio As New Timer With {.Interval = 200}
        AddHandler relogio.Tick, Sub()
                                     Dim dialogo = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Modal)
                                     If dialogo Is Nothing Then Return
                                     ' Stopped before filling, so the dialog is handled once.
                                     relogio.Stop()
                                     For Each v In {"Servidor=localhost", "Username=valsanor", "Password=valsanor", "Empresa=" & BaseDados.Nome}
                                         ' Each control is found by the key before "=":
                                         ' "Servidor=localhost" puts localhost in the control
                                         ' named Servidor.
                                         dialogo.Controls(v.Split("="c)(0)).Text = v.Split("="c)(1)
                                     Next
                                     ' Clicking the AcceptButton closes the dialog and lets f.Show
                                     ' return.
                                     CType(dialogo.AcceptButton, Button).PerformClick()
                                 End Sub
        relogio.Start()
        Try
            Using f As New frmMapaComissoes
                f.Show()
                Assert.Contains("Empresa=" & BaseDados.Nome, File.ReadAllLines(Path.Combine(publico, "LORVENO", "VALSANOR.isi")))
                Assert.Contains("Database=" & BaseDados.Nome, mySession.ConnectionString)
            End Using
        Finally
            relogio.Dispose()
            ' Other tests read the fixture's PUBLIC folder, so it is put back whatever happened.
            Environment.SetEnvironmentVariable("PUBLIC", BaseDados.Publico)
        End Try
    End Sub

End Class
