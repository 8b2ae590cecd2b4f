' Recalculates salesperson commissions for a chosen year, month range and salesperson code range,
' then shows them as a grouped grid printout or print preview, or writes them to an Excel
' workbook. On load it connects to the database through the settings file and reads from that same
' file the document-type filters that later queries use. Every output button runs Processamento
' first. After confirmation, Processamento deletes the stored calculated commissions for the
' selection, rebuilds them through ProcessarRecolhas alone or through ProcessarGuias followed by
' ProcessarRecibos, and reads them back as one table. That table then feeds the grid and print
' routines, or GravaExcel. The print header and workbook title reuse iAno, iMesI and iMesF as
' Processamento captured them, so output must follow a processing run.
Imports Syncfusion.GridExcelConverter
Imports Syncfusion.XlsIO
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Geral.Validacoes

''' <summary>
''' Selection state moves between events in two ways: the combos and code boxes are read afresh on
''' each run, while the SQL filter fragments are built once at load time and kept for the life of
''' the form.
''' </summary>
Public Class frmMapaComissoes
    '-----------------------------------------------------------------------------------------------
    ' Ficheiro de configurações iniciais
    '-----------------------------------------------------------------------------------------------
    Dim sFicheiroisi As String
    Dim sPercurso As String
    ''' <summary>
    ''' Serves the salesperson and client lookups and the table check; oComiss handles every
    ''' commission read, deletion and write.
    ''' </summary>
    Private oDados As New Cl_Dados
    ''' <summary>
    ''' Portuguese month names at indexes 0 to 11. Limpar fills them, and the combos, the print
    ''' header and the workbook title look them up with month number minus one.
    ''' </summary>
    Dim sMeses(11) As String
    ''' <summary>
    ''' True only while a combo is being refilled; each refresh routine lowers it in its Finally
    ''' block, so a failed refill never leaves it raised.
    ''' </summary>
    Dim mLoadingMeses As Boolean
    Dim mLoadingAnos As Boolean
    Dim myQueroSair As Boolean = False
    ''' <summary>
    ''' Gate for the code box Validating handlers. Only Enter or Escape navigation, or a pick from
    ''' the lookup list, raises it, and each Validating run lowers it again. When focus leaves a box
    ''' by mouse click, the existence check is skipped.
    ''' </summary>
    Dim bValidar As Boolean = False
    Dim oComiss As New Cl_Comissoes

    ''' <summary>
    ''' Selection captured from the combos by Processamento, and again by ProcessarRecolhas and
    ''' ProcessarGuias. Months are 1-based, so combo index 0 becomes month 1.
    ''' </summary>
    Dim iMesI As Int16
    Dim iMesF As Int16
    Dim iAno As Int16
    ''' <summary>
    ''' Filter fragments built at load from the settings file. sWhereRec and sWhereOrdens end up as
    ''' ready-to-append " and (...)" clauses, sWhereGTC keeps only the raw prefix that becomes
    ''' sLike, and sExcluirRec keeps the raw ExcluirRecibos value.
    ''' </summary>
    Dim sWhereRec As String
    Dim sWhereGTC As String
    Dim sWhereOrdens As String
    Dim sLike As String
    Dim sExcluirRec As String


    '------------------------------------------------------------------------------------------------------------
    Private Sub frmMapaComissoes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The product name forms the settings file name, so it must be set before LigaBD and
        ' LerParametros build their paths.
        sFicheiroisi = Application.ProductName
        ' Must run before anything touches the database; it ends the whole program when the
        ' connection settings cannot be created.
        LigaBD()
        ' Centres the form in the screen's working area using integer division.
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        bValidar = False
        Label6.Text = "Versão: " + My.Application.Info.Version.ToString()

        ' Limpar fills sMeses before the combos are populated from it, so it must come before any
        ' month lookup.
        Limpar()
        CriaTabelas()
        sWhereRec = ""
        ' LerParametros leaves the receipt and order fragments as bare OR lists; the steps below
        ' wrap them in parentheses or substitute defaults when a setting is empty.
        LerParametros()
        ' A list such as "c.Tpdoc= 'A'  OR c.Tpdoc= 'B' " becomes " and (c.Tpdoc= 'A'  OR c.Tpdoc=
        ' 'B'  )", which keeps the OR inside the parentheses once it is appended to a larger WHERE
        ' clause.
        If sWhereRec > "" Then
            sWhereRec = " and (" + sWhereRec + " )"
        Else
            ' With no Recibos setting, only receipt headers of type REC are read.
            sWhereRec = " and (c.TpDoc='REC')"
        End If
        ' The guides setting supplies a prefix for a LIKE pattern: a first entry of "GTX" gives
        ' "GTX%", and an empty one gives "GTC%".
        If sWhereGTC > "" Then
            sLike = sWhereGTC + "%"
        Else
            sLike = "GTC%"
        End If
        If sWhereOrdens > "" Then
            sWhereOrdens = " and (" + sWhereOrdens + " )"
        Else
            ' With no Ordens setting, the order filter falls back to type OR only.
            sWhereOrdens = " and (c.Tpdoc='OR')"
        End If


    End Sub
    Public Sub Limpar()
        sMeses(0) = "Janeiro"
        sMeses(1) = "Fevereiro"
        sMeses(2) = "Março"
        sMeses(3) = "Abril"
        sMeses(4) = "Maio"
        sMeses(5) = "Junho"
        sMeses(6) = "Julho"
        sMeses(7) = "Agosto"
        sMeses(8) = "Setembro"
        sMeses(9) = "Outubro"
        sMeses(10) = "Novembro"
        sMeses(11) = "Dezembro"


        cb_Ano_Refresh()
        cb_Mes_I_Refresh()
        cb_Mes_F_Refresh()

        Lb_Com_F.Text = ""
        Lb_Com_I.Text = ""

        ' The default salesperson range runs from "0" to "zzzzz". These bounds are passed
        ' unchanged to the deletion and the reads in Processamento.
        Tb_Com_I.Text = "0"
        Tb_Com_F.Text = "zzzzz"

        ' Recolhas mode is the default. The radio decides both which processing path runs and the
        ' word used in the printed title.
        Rb_Recolha.Checked = True
    End Sub
    Private Sub cb_Mes_I_Refresh()

        ' Raised before clearing, because Items.Clear and the SelectedIndex assignment both change
        ' the selection.
        mLoadingMeses = True

        Try
            cb_Mes_I.Items.Clear()
            For iMes As Int16 = 0 To 11
                cb_Mes_I.Items.Add(sMeses(iMes))
            Next
            ' Month() is 1-based and the list is 0-based, so the current month is preselected by
            ' subtracting one. Any exception below is discarded, which leaves the list as far as
            ' it got.
            cb_Mes_I.SelectedIndex = Month(Now()) - 1
        Catch ex As Exception

        Finally
            mLoadingMeses = False

        End Try

    End Sub
    Private Sub cb_Mes_F_Refresh()

        mLoadingMeses = True

        Try
            Cb_Mes_F.Items.Clear()
            For iMes As Int16 = 0 To 11
                Cb_Mes_F.Items.Add(sMeses(iMes))
            Next
            Cb_Mes_F.SelectedIndex = Month(Now()) - 1
        Catch ex As Exception

        Finally
            mLoadingMeses = False

        End Try

    End Sub
    Private Sub cb_Ano_Refresh()

        mLoadingAnos = True

        Try
            cb_Ano.Items.Clear()
            Dim iAno As Int16
            ' The list runs from 2018 to one year past the current year, so the current year sits
            ' at index Year - 2018. When the current year is seven years after 2018, that gives
            ' index 7 of nine items.
            For iAno = 2018 To Year(Now()) + 1
                ' Items are added as Int16 values, not strings, which lets Processamento assign
                ' SelectedItem directly to iAno.
                cb_Ano.Items.Add(iAno)
            Next
            cb_Ano.SelectedIndex = Year(Now()) - 2018
        Catch ex As Exception

        Finally
            mLoadingAnos = False

        End Try

    End Sub

    Private Sub Bt_sair_Click(sender As Object, e As EventArgs) Handles Bt_sair.Click
        myQueroSair = True

        Me.Close()
    End Sub

    ''' <summary>
    ''' Only resets the on-screen selection to its defaults; calculated commissions already written
    ''' to the database stay there.
    ''' </summary>
    Private Sub Bt_cancelar_Click(sender As Object, e As EventArgs) Handles Bt_cancelar.Click
        myQueroSair = True
        Limpar()
    End Sub
    Private Sub frmMapaComissoes_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        myQueroSair = True
        e.Cancel = False

    End Sub
    Private Sub Tb_Com_I_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Tb_Com_I.KeyUp
        Select Case e.KeyCode


            ' Ctrl+L in the box opens the same lookup list as the box's button.
            Case Windows.Forms.Keys.L

                If e.Control Then
                    Call Bt_Com_I_Click(sender, e)
                End If
        End Select

    End Sub
    Private Sub Tb_Com_F_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Tb_Com_F.KeyUp
        Select Case e.KeyCode


            Case Windows.Forms.Keys.L

                If e.Control Then
                    Call Bt_Com_F_Click(sender, e)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' A non-empty code picked from the list is placed in the lower bound box. Raising bValidar and
    ''' sending TAB then moves focus out, which fires Validating and fills the name label.
    ''' </summary>
    Private Sub Bt_Com_I_Click(sender As Object, e As EventArgs) Handles Bt_Com_I.Click
        Dim oListas As New Cl_Listas
        Dim sCodigo As String

        ' Only a non-empty returned code is taken; otherwise focus just returns to the box.
        sCodigo = oListas.Comerciais()
        If sCodigo > "" Then
            Tb_Com_I.Text = sCodigo.ToString
            Tb_Com_I.Select()
            bValidar = True
            SendKeys.Send("{TAB}")
        Else
            Tb_Com_I.Select()
        End If
        oListas = Nothing

    End Sub
    ''' <summary>
    ''' Mirror of Bt_Com_I_Click for the upper bound box.
    ''' </summary>
    Private Sub Bt_Com_F_Click(sender As Object, e As EventArgs) Handles Bt_Com_F.Click
        Dim oListas As New Cl_Listas
        Dim sCodigo As String

        sCodigo = oListas.Comerciais()
        If sCodigo > "" Then
            Tb_Com_F.Text = sCodigo.ToString
            Tb_Com_F.Select()
            bValidar = True
            SendKeys.Send("{TAB}")
        Else
            Tb_Com_F.Select()
        End If
        oListas = Nothing

    End Sub
    ''' <summary>
    ''' Runs the existence check only when bValidar was raised by keyboard navigation or a list
    ''' pick.
    ''' </summary>
    Private Sub Tb_Com_I_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Tb_Com_I.Validating

        Dim sNome As List(Of String)

        If bValidar Then
            ' A blank box clears the label without a lookup. For a non-blank box, a first element
            ' of "0" from oValidar.Comerciais means the code was not found; otherwise the second
            ' element is the name shown.
            If Trim(Tb_Com_I.Text) > "" Then
                Dim oValidar As New Cl_Validacoes
                sNome = oValidar.Comerciais(Tb_Com_I.Text)
                If sNome(0) = "0" Then
                    ' Cancelling holds focus in the box after the error message.
                    e.Cancel = True
                    MsgBox("O Comercial indicado não existe!", MsgBoxStyle.Critical, "Mapas Análise")
                    Lb_Com_I.Text = ""
                Else
                    Lb_Com_I.Text = sNome(1)
                    e.Cancel = False
                End If


            Else
                Lb_Com_I.Text = ""
            End If
        End If
        ' Lowered whether or not a check ran, so each raise of the flag covers exactly one
        ' Validating event.
        bValidar = False

    End Sub
    ''' <summary>
    ''' Same check as Tb_Com_I_Validating, applied to the upper bound box and its label.
    ''' </summary>
    Private Sub Tb_Com_F_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Tb_Com_F.Validating

        Dim sNome As List(Of String)

        If bValidar Then
            If Trim(Tb_Com_F.Text) > "" Then
                Dim oValidar As New Cl_Validacoes
                sNome = oValidar.Comerciais(Tb_Com_F.Text)
                If sNome(0) = "0" Then
                    e.Cancel = True
                    MsgBox("O Comercial indicado não existe!", MsgBoxStyle.Critical, "Mapas Análise")
                    Lb_Com_F.Text = ""
                Else
                    Lb_Com_F.Text = sNome(1)
                    e.Cancel = False
                End If

            Else
                Lb_Com_F.Text = ""
            End If
        End If
        bValidar = False

    End Sub
    ''' <summary>
    ''' The settings file is %PUBLIC%\LORVENO\&lt;product name&gt;.isi, and its folder is created
    ''' first.
    ''' </summary>
    Private Sub LigaBD()
        Dim sRegSetup As String = String.Empty

        ' KeyPreview lets the form's KeyDown handler see Enter and Escape before the focused
        ' control does. That handler drives Tab navigation and arms validation.
        KeyPreview = True

        Dim oDir As New Geral.Base
        ' The settings folder under the PUBLIC profile is created before anything reads or writes
        ' the settings file there.
        oDir.Directoria_Criar(System.Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO")
        oDir = Nothing

        sRegSetup = System.Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO\" & sFicheiroisi & ".isi"


        'Verifica Perfil
        mySession = New cl_sessao With {.FicheiroIni = sRegSetup}

        '-------------------------------------------------------------------------------------------
        Dim sServidor As String = String.Empty
        Dim sNomeBD As String = String.Empty
        Dim sOwner As String = String.Empty
        Dim sPassword As String = String.Empty
        Dim sConnectionString As String = String.Empty

        Dim myIni As New Geral.ini With {.FicheiroIni = sRegSetup}

        ' Ligacaodados_Criar runs when the settings file is absent, or when it is present but the
        ' server, user, password or company key is empty. A False result ends the whole
        ' application through End.
        If Not System.IO.File.Exists(mySession.FicheiroIni.ToString) Then
            Dim oSqlNet As New Geral.Base
            If oSqlNet.Ligacaodados_Criar(mySession.FicheiroIni.ToString) = False Then
                oSqlNet = Nothing
                End
            End If
        Else
            ' Or does not short-circuit in Visual Basic, so all four keys are read even after the
            ' first empty one.
            If myIni.Ler("SQL", "Servidor") = "" Or _
                myIni.Ler("Sql", "Username") = "" Or _
                myIni.Ler("Sql", "Password") = "" Or _
                myIni.Ler("Sql", "Empresa") = "" Then


                Dim oSqlNet As New Geral.Base
                If oSqlNet.Ligacaodados_Criar(mySession.FicheiroIni.ToString) = False Then
                    oSqlNet = Nothing
                    End
                End If
            End If
        End If

        Dim oSql As New Geral.Base
        ' The connection details reach the shared session only on a True result; otherwise the
        ' session holds just the settings file path it was created with.
        If oSql.LigacaoBaseDados(sConnectionString, sServidor, sOwner, sPassword, sNomeBD, mySession.FicheiroIni.ToString) Then

            With mySession
                .ConnectionString = sConnectionString
                .Servidor = sServidor.ToString
                .SqlUser = sOwner.ToString
                .SqlPassword = sPassword.ToString
                .NomeBaseDados = sNomeBD
                ' Sets again the same settings path the session was created with.
                .FicheiroIni = System.Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO\" & sFicheiroisi & ".isi"
            End With

        End If


        oSql = Nothing


        Dim SS As New Geral.Sistema
        SS = Nothing
        oSql = Nothing


    End Sub
    Private Sub frmMapaComissoes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Enter moves focus forward and Escape moves it back. Both keys are suppressed so the
        ' focused control never receives them, and both arm validation for the box being left.
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
            bValidar = True
        End If

        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            SendKeys.Send("+{TAB}")
            bValidar = True
        End If

    End Sub
    ''' <summary>
    ''' Shows the freshly processed commissions in a maximised print preview.
    ''' </summary>
    Private Sub Bt_Ecra_Click(sender As Object, e As EventArgs) Handles Bt_Ecra.Click

        '-------------------------------------------------------------------------------------------
        Dim dtTemp As New DataTable
        Dim bPode As Boolean = True

        ' Processamento fills dtTemp and reports through bPode whether there is anything to show.
        ' A declined confirmation, a failed deletion or an empty result skips the output.
        Processamento(dtTemp, bPode)
        If bPode Then
            CarregaGrelhaImp(dtTemp)
            Print_MBA(1)
        End If

    End Sub
    ''' <summary>
    ''' Same processing as the screen button, but the output goes to the printer dialog.
    ''' </summary>
    Private Sub Bt_Imp_Click(sender As Object, e As EventArgs) Handles bt_Imp.Click

        '-------------------------------------------------------------------------------------------
        Dim dtTemp As New DataTable
        Dim bPode As Boolean = True

        Processamento(dtTemp, bPode)
        If bPode Then
            CarregaGrelhaImp(dtTemp)
            Print_MBA(2)

        End If

    End Sub
    ''' <summary>
    ''' Order matters: capture the selection, confirm, delete the stored results for it, rebuild
    ''' them, then read them back. Pode tells the caller whether dtTemp holds rows to output.
    ''' </summary>
    Public Sub Processamento(ByRef dtTemp As Data.DataTable, ByRef Pode As Boolean)

        ' Combo index 0, the first month, becomes month 1; SelectedItem is the Int16 year item
        ' added by cb_Ano_Refresh.
        iMesI = cb_Mes_I.SelectedIndex + 1
        iMesF = Cb_Mes_F.SelectedIndex + 1
        iAno = cb_Ano.SelectedItem

        ' The No button is the default, so pressing Enter on the prompt cancels the run and
        ' nothing is deleted.
        If MsgBox("Confirma o processamento de Comissões? ", vbQuestion + vbYesNo + vbDefaultButton2, "") = vbYes Then

            ' Calculated commissions for the year, month range and salesperson range are deleted
            ' before they are written again. When the deletion fails, nothing is written.
            If Not oComiss.ApagarComissoesCalculadas(iMesI, iMesF, iAno, Tb_Com_I.Text, Tb_Com_F.Text) Then
                MsgBox("Não foi possível apagar as comissões calculadas!", MsgBoxStyle.Critical, "Mapas Análise")
                Pode = False
                Exit Sub
            End If

            ' The radio selects the source. Recolhas mode rebuilds from ProcessarRecolhas alone;
            ' the other mode runs ProcessarGuias and then ProcessarRecibos, and both paths write
            ' through oComiss.
            If Rb_Recolha.Checked Then
                ProcessarRecolhas()
            Else
                ProcessarGuias()
                ProcessarRecibos()
            End If

            ' The report is read back from the records just written, using the same year, months
            ' and code range as the deletion.
            dtTemp = oComiss.LerComissoes_Imp(iAno, iMesI, iMesF, Tb_Com_I.Text, Tb_Com_F.Text)

            ' Pode becomes True only when rows came back; callers rely on it before passing dtTemp
            ' to the grid or the workbook.
            If dtTemp.Rows.Count = 0 Then
                MsgBox("Não existe informação para as condições solicitadas!", MsgBoxStyle.Information, "Mapas Análise")
                Pode = False
            Else
                Pode = True
            End If
        Else
            Pode = False
        End If


    End Sub
    ''' <summary>
    ''' Builds receipt-based commission records. Each receipt header in the period is read, and each
    ''' of its lines whose document type FT accepts is traced to its invoice header and invoice
    ''' lines. Every invoice line yields one record.
    ''' </summary>
    Public Sub ProcessarRecibos()

        ' sWhereRec limits the header read to the configured receipt types, or to REC by default.
        Dim dtCabRec As DataTable = oComiss.LerRecibos_Cab(iAno, iMesI, iMesF, sWhereRec)
        Dim dtLinRec As DataTable

        Dim dtLinFt As DataTable
        Dim dtCabFt As DataTable

        Dim dtTemp As DataTable

        Dim sVendedor As String
        Dim VlComiss As Decimal
        Dim sNomeVend As String
        Dim VlPago As Decimal
        Dim dDataPagto As Date
        Dim dDataVenc As Date
        Dim sTermoLiq As String
        Dim VlLiq As Decimal
        Dim VlComissaoRec As Decimal
        Dim dDataDoc As Date
        Dim dDataFt As Date
        Dim sNumFt As String
        Dim sCliente As String
        Dim sNomeCliente As String
        Dim VlFT As Decimal
        Dim sTermoComiss As String
        Dim VlPercPgto As Double
        Dim VlAcumLiq As Decimal

        If dtCabRec.Rows.Count > 0 Then

            For Each drC As DataRow In dtCabRec.Rows

                VlLiq = drC.Item("VlRegul")
                dDataPagto = drC.Item("Data")
                ' sExcluirRec, the raw ExcluirRecibos setting, is passed to the line read together
                ' with the receipt key.
                dtLinRec = oComiss.LerRecibos_Lin(drC.Item("TpDoc"), drC.Item("Ano"), drC.Item("SeriePgt"), drC.Item("NumDoc"), sExcluirRec)

                If dtLinRec.Rows.Count > 0 Then
                    For Each drLRec As DataRow In dtLinRec.Rows

                        ' FT is queried for each line's document type. Lines whose type it rejects
                        ' are skipped, and no record is written for them.
                        If FT(drLRec.Item("TpDocL")) Then


                            dDataVenc = drLRec.Item("DataVenc")
                            dDataDoc = drLRec.Item("DataDoc")

                            ' Receipt key written as Type/Year/Series/Number. Further down it is
                            ' joined to the invoice key as "receipt-invoice" in the record's
                            ' document text.
                            sTermoLiq = drC.Item("TpDoc") & "/" & drC.Item("Ano") & "/" & drC.Item("SeriePgt") & "/" & drC.Item("NumDoc")

                            ' The paid share is the part of the original amount this receipt line
                            ' settles: paying 250 of 1000 gives 0.25. A zero original amount gives
                            ' share 0 instead of a division by zero, so such lines produce zero
                            ' commission.
                            If drLRec.Item("VlOrig") = 0 Then
                                VlPercPgto = 0
                            Else
                                VlPercPgto = drLRec.Item("VlPago") / drLRec.Item("VlOrig")
                            End If
                            VlPago = drLRec.Item("VlPago")
                            dtCabFt = oComiss.LerFaturas_Cab(drLRec.Item("TpDocL"), drLRec.Item("AnoL"), drLRec.Item("SerieL"), drLRec.Item("NumdocL"))


                            If dtCabFt.Rows.Count > 0 Then
                                For Each drCFt As DataRow In dtCabFt.Rows

                                    sTermoComiss = drLRec.Item("TpDocL") & "/" & drLRec.Item("AnoL") & "/" & drLRec.Item("SerieL") & "/" & drLRec.Item("NumdocL")

                                    VlFT = drCFt.Item("TotDoc")
                                    ' Salesperson and client come from the invoice header, so the
                                    ' commission follows the invoice's salesperson.
                                    sVendedor = drCFt.Item("Vendedor")
                                    sCliente = drCFt.Item("Terceiro")
                                    dtTemp = oDados.LerComercial(sVendedor)
                                    ' An unknown salesperson gets rate 0 and an empty name. The
                                    ' lines are still written, but with zero commission.
                                    If dtTemp.Rows.Count = 0 Then
                                        VlComiss = 0
                                        sNomeVend = ""
                                    Else
                                        VlComiss = dtTemp.Rows(0).Item("Comissao")
                                        sNomeVend = dtTemp.Rows(0).Item("Nome")
                                    End If
                                    dtTemp = oDados.LerCliente(sCliente)
                                    If dtTemp.Rows.Count = 0 Then
                                        sNomeCliente = ""
                                    Else
                                        ' Apostrophes are stripped from the client name before it
                                        ' is stored.
                                        sNomeCliente = Replace(dtTemp.Rows(0).Item("Nome"), "'", "")
                                    End If


                                    dtLinFt = oComiss.LerLinhas(drCFt.Item("TpDoc"), drCFt.Item("Ano"), drCFt.Item("Serie"), drCFt.Item("NNumdoc"))

                                    If dtLinFt.Rows.Count > 0 Then
                                        For Each drlFt As DataRow In dtLinFt.Rows


                                            ' Each invoice line becomes one record, filed under
                                            ' the year and month of the receipt date, not the
                                            ' invoice date. Its base amount is round(TotValor ×
                                            ' share, 2): a 400.00 line paid at 0.25 gives 100.00.
                                            VlAcumLiq = drlFt.Item("TotValor")
                                            ' Commission is line total × paid share × percentage
                                            ' rate, rounded to cents. A 400.00 line with share
                                            ' 0.25 and rate 5 gives 400 × 0.25 × 5 / 100 = 5.00.
                                            VlComissaoRec = Math.Round(VlAcumLiq * VlPercPgto * VlComiss / 100, 2)

                                            ' When the invoice line names an origin document, that
                                            ' document's number and date are looked up. If there
                                            ' is no origin, or the lookup finds nothing, an empty
                                            ' number and a fixed fallback date are written
                                            ' instead.
                                            If drlFt.Item("OrDoc") > "" Then
                                                dtTemp = oComiss.LerFaturas_Cab(drlFt.Item("OrDoc"), drlFt.Item("OrAno"), drlFt.Item("OrSerie"), drlFt.Item("OrNum"))
                                                If dtTemp.Rows.Count > 0 Then
                                                    sNumFt = dtTemp.Rows(0).Item("VNumDoc")
                                                    dDataFt = dtTemp.Rows(0).Item("Data")
                                                Else
                                                    sNumFt = ""
                                                    dDataFt = CDate("01-01-1900")
                                                End If

                                            Else
                                                sNumFt = ""
                                                dDataFt = CDate("01-01-1900")
                                            End If

                                            '-------------------------------------------------------------------
                                            oComiss.GravaRegistoComissRecibos(Year(dDataPagto),
                                                                          Month(dDataPagto),
                                                                          sVendedor, sNomeVend,
                                                                          sNumFt, dDataFt,
                                                                          sCliente, sNomeCliente,
                                                                          0, sTermoLiq & "-" & sTermoComiss, VlComiss,
                                                                          Math.Round(VlAcumLiq * VlPercPgto, 2), VlComissaoRec)
                                            '-------------------------------------------------------------------


                                        Next

                                    End If



                                Next


                            End If


                        End If

                    Next


                End If


            Next


        End If


    End Sub
    ''' <summary>
    ''' Reads the selection from the combos itself, so the period matches Processamento even when
    ''' this routine is called on its own. Each returned row is passed unchanged to
    ''' GravaRegistoComiss.
    ''' </summary>
    Public Sub ProcessarRecolhas()

        iMesI = cb_Mes_I.SelectedIndex + 1
        iMesF = Cb_Mes_F.SelectedIndex + 1
        iAno = cb_Ano.SelectedItem


        ' sLike and sWhereOrdens carry the configured guide prefix and the order-type filter into
        ' the read.
        Dim dtTemp As DataTable = oComiss.LerRecolhas(iMesI, iMesF, iAno, Tb_Com_I.Text, Tb_Com_F.Text, sLike, sWhereOrdens)

        If dtTemp.Rows.Count > 0 Then

            For Each drRecolha As DataRow In dtTemp.Rows
                oComiss.GravaRegistoComiss(drRecolha)
            Next

        End If


    End Sub
    ''' <summary>
    ''' Same shape as ProcessarRecolhas, but reads through LerGuias. Each row goes straight to the
    ''' same writer, GravaRegistoComiss.
    ''' </summary>
    Public Sub ProcessarGuias()

        iMesI = cb_Mes_I.SelectedIndex + 1
        iMesF = Cb_Mes_F.SelectedIndex + 1
        iAno = cb_Ano.SelectedItem

        Dim dtTemp As DataTable = oComiss.LerGuias(iMesI, iMesF, iAno, Tb_Com_I.Text, Tb_Com_F.Text, sLike, sWhereOrdens)

        If dtTemp.Rows.Count > 0 Then

            For Each drRecolha As DataRow In dtTemp.Rows
                oComiss.GravaRegistoComiss(drRecolha)
            Next

        End If


    End Sub
    Public Sub CriaTabelas()

        If oDados.ExisteTabela("isi_COM_ComissoesCalculadas") Then
            oDados.CriaTabelas()
        End If


    End Sub
    ''' <summary>
    ''' Sets the grid's look and behaviour before data is bound; the only call, from
    ''' CarregaGrelhaImp, passes True for all three edit flags.
    ''' </summary>
    Public Sub ActGrelhaImp(ByVal bPodeAdicionar As Boolean, ByVal bPodeApagar As Boolean, ByVal bPodeEditar As Boolean)


        With GrelhaImp

            .GridVisualStyles = GridVisualStyles.Office2016White
            .EnableAutoSize = True
            .Table.DefaultRecordRowHeight = 15
            .Table.DefaultColumnHeaderRowHeight = 30
            .Table.DefaultCaptionRowHeight = 17
            .Table.DefaultSummaryRowHeight = 17


            .Table.Appearance.AnyRecordFieldCell.Font = New GridFontInfo(New Font("Arial", 7, FontStyle.Regular))
            .Table.Appearance.AnySummaryCell.Font = New GridFontInfo(New Font("Arial", 7, FontStyle.Bold))
            .Table.Appearance.GroupCaptionCell.Font = New GridFontInfo(New Font("Arial", 7, FontStyle.Bold))


            .AllowedOptimizations = Syncfusion.Grouping.EngineOptimizations.DisableCounters
            .TableOptions.AllowSortColumns = True
            .TableOptions.ListBoxSelectionMode = SelectionMode.One
            .TableOptions.ListBoxSelectionColorOptions = GridListBoxSelectionColorOptions.ApplySelectionColor

            ' The three flags map directly to editing, adding and removing rows in the bound
            ' table.
            .TableDescriptor.AllowEdit = bPodeEditar
            .TableDescriptor.AllowNew = bPodeAdicionar
            .TableDescriptor.AllowRemove = bPodeApagar

            .TopLevelGroupOptions.ShowCaption = False

            .GridGroupDropArea.Visible = False
            .BorderStyle = BorderStyle.None
        End With


    End Sub
    ''' <summary>
    ''' Binds the report table and lays out its columns. Every column is addressed by name, so the
    ''' layout assumes the table from LerComissoes_Imp carries each of these names.
    ''' </summary>
    Public Sub ActGrelhaImpCampos(ByVal dtTemp As Data.DataTable)

        With GrelhaImp

            .DataSource = dtTemp

            .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend
            .TableModel.Options.AlphaBlendSelectionColor = Color.Blue

            .TopLevelGroupOptions.ShowCaption = False
            .TableDescriptor.GroupedColumns = Nothing
            ' Records are grouped by period, then by salesperson within each period. Both columns
            ' are removed from the visible columns below, which leaves their values to the group
            ' structure.
            .TableDescriptor.GroupedColumns.Add("Periodo")
            .TableDescriptor.GroupedColumns.Add("Comercial")

            .TableDescriptor.Columns("Periodo").Width = 50
            .TableDescriptor.Columns("Periodo").HeaderText = "Período"
            .TableDescriptor.Columns("Periodo").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Periodo").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.VisibleColumns.Remove("Periodo")

            .TableDescriptor.Columns("Comercial").Width = 50
            .TableDescriptor.Columns("Comercial").HeaderText = "Comercial"
            .TableDescriptor.Columns("Comercial").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Comercial").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.VisibleColumns.Remove("Comercial")

            .TableDescriptor.Columns("Tipo").Width = 50
            .TableDescriptor.Columns("Tipo").HeaderText = "Tipo"
            .TableDescriptor.Columns("Tipo").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Tipo").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("IdDoc").Width = 120
            .TableDescriptor.Columns("IdDoc").HeaderText = "Id.Doc."
            .TableDescriptor.Columns("IdDoc").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("IdDoc").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Data").Width = 60
            .TableDescriptor.Columns("Data").HeaderText = "Data"
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.Format = "dd-MM-yyyy"
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Cliente").Width = 90
            .TableDescriptor.Columns("Cliente").HeaderText = "Cliente"
            .TableDescriptor.Columns("Cliente").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Cliente").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("NomeCliente").Width = 210
            .TableDescriptor.Columns("NomeCliente").HeaderText = "Nome Cliente"
            .TableDescriptor.Columns("NomeCliente").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("NomeCliente").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("NoJantes").Width = 60
            .TableDescriptor.Columns("NoJantes").HeaderText = "No.Jnt"
            .TableDescriptor.Columns("NoJantes").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
            .TableDescriptor.Columns("NoJantes").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' The format has three sections: the first applies to every nonzero value, the second
            ' is empty, and the third prints a blank for zero, so zero amounts show as empty
            ' cells.
            .TableDescriptor.Columns("NoJantes").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

            .TableDescriptor.Columns("TipoCom").Width = 60
            .TableDescriptor.Columns("TipoCom").HeaderText = "Tp.Com."
            .TableDescriptor.Columns("TipoCom").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("TipoCom").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.VisibleColumns.Remove("TipoCom")

            .TableDescriptor.Columns("Doc").Width = 180
            .TableDescriptor.Columns("Doc").HeaderText = "Doc."
            .TableDescriptor.Columns("Doc").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Doc").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("ComUnit").Width = 70
            .TableDescriptor.Columns("ComUnit").HeaderText = "Com.Unit."
            .TableDescriptor.Columns("ComUnit").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
            .TableDescriptor.Columns("ComUnit").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("ComUnit").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

            .TableDescriptor.Columns("Valor").Width = 70
            .TableDescriptor.Columns("Valor").HeaderText = "Valor"
            .TableDescriptor.Columns("Valor").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
            .TableDescriptor.Columns("Valor").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Valor").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

            .TableDescriptor.Columns("Comissao").Width = 70
            .TableDescriptor.Columns("Comissao").HeaderText = "Vlr.Com."
            .TableDescriptor.Columns("Comissao").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
            .TableDescriptor.Columns("Comissao").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Comissao").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

            ' Groups are expanded after grouping is set so every record shows without clicking.
            .Table.ExpandAllGroups()

            .TableModel.Properties.BlackWhite = True
            .TableDescriptor.SummaryRows = Nothing
            Dim ssum As New GridSummaryColumnDescriptor

            With ssum
                .DataMember = "NoJantes"
                .Format = "{Sum:### ### ##0.00;;''}"
                .Name = "Total"
                .SummaryType = Syncfusion.Grouping.SummaryType.DoubleAggregate

                .Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Center
            End With

            Dim ssum1 As New GridSummaryColumnDescriptor
            With ssum1
                .DataMember = "Comissao"
                .Format = "{Sum:## ### ##0.00}"
                .Name = "Total1"
                .SummaryType = Syncfusion.Grouping.SummaryType.DoubleAggregate

                .Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Center
            End With
            ' One summary row named "sum" carries both totals: NoJantes, blank when zero, and
            ' Comissao, always formatted. The row is tinted pale yellow.
            Dim srow As New GridSummaryRowDescriptor("sum", "Total", ssum)
            srow.SummaryColumns.AddRange(New GridSummaryColumnDescriptor() {ssum1})

            srow.Appearance.AnySummaryCell.Interior = New Syncfusion.Drawing.BrushInfo(Color.FromArgb(255, 231, 162))
            .TableDescriptor.SummaryRows.Add(srow)

        End With


    End Sub
    ''' <summary>
    ''' Style first, then binding and column layout, so the layout applies to the grid as just
    ''' configured.
    ''' </summary>
    Public Sub CarregaGrelhaImp(ByVal dttemp As DataTable)

        ActGrelhaImp(True, True, True)
        ActGrelhaImpCampos(dttemp)

    End Sub
    ''' <summary>
    ''' Prints the current grid contents with the custom header and footer. iModo 1 opens a preview;
    ''' any other value goes to the printer dialog.
    ''' </summary>
    Public Sub Print_MBA(ByVal iModo As Int32)
        Dim gridPrintDoc As Syncfusion.GridHelperClasses.GridPrintDocumentAdv
        gridPrintDoc = New Syncfusion.GridHelperClasses.GridPrintDocumentAdv(GrelhaImp.TableControl)
        ' Margins are in hundredths of an inch: 0.1 inch left and right, 0.25 inch top and bottom.
        gridPrintDoc.DefaultPageSettings.Margins = New Printing.Margins(10, 10, 25, 25)
        AddHandler gridPrintDoc.DrawGridPrintHeader, AddressOf Pd_DrawGridPrintHeader
        AddHandler gridPrintDoc.DrawGridPrintFooter, AddressOf Pd_DrawGridPrintFooter

        ' Reserves the bands that Pd_DrawGridPrintHeader and Pd_DrawGridPrintFooter draw into.
        gridPrintDoc.HeaderHeight = 100

        gridPrintDoc.FooterHeight = 30

        gridPrintDoc.DefaultPageSettings.Landscape = True

        If iModo = 1 Then
            With New Windows.Forms.PrintPreviewDialog()
                .Document = gridPrintDoc
                .UseAntiAlias = True
                .WindowState = Windows.Forms.FormWindowState.Maximized
                .ShowDialog()
            End With
        Else
            With New System.Windows.Forms.PrintDialog()
                .Document = gridPrintDoc
                If .ShowDialog() = DialogResult.OK Then
                    gridPrintDoc.Print()
                End If
            End With

        End If


    End Sub
    ''' <summary>
    ''' Draws a three-line title from iAno, iMesI and iMesF as Processamento captured them. Month
    ''' names come from sMeses at month minus one, so month 1 prints "Janeiro".
    ''' </summary>
    Private Sub Pd_DrawGridPrintHeader(ByVal sender As Object, ByVal e As Syncfusion.GridHelperClasses.GridPrintHeaderFooterTemplateArgs)

        Dim bounds As Rectangle = e.DrawRectangle

        Dim clr As Color = Color.Black

        Dim b As New System.Drawing.SolidBrush(clr)
        Dim fnt As Font = New Font("Arial", 14, FontStyle.Bold)
        Dim sf As New StringFormat()
        Dim sLine As String = ""
        Dim sModo As String = ""

        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Near
        ' The title word follows the same radio that chose the processing path.
        If Rb_Recolha.Checked Then
            sModo = "Recolhas"
        Else
            sModo = "Recibos"
        End If

        sLine = "Mapa de Comissões - " & sModo & _
            vbNewLine & "Ano - " & iAno & "   Meses - " & sMeses(iMesI - 1) & "  a " & sMeses(iMesF - 1) & vbNewLine

        sLine = sLine & "Comerciais " & Tb_Com_I.Text & "  a  " & Tb_Com_F.Text

        ' Text starts 10 units in from the band's top-left corner and is centred horizontally in a
        ' rectangle the size of the band.
        e.Graphics.DrawString(sLine, fnt, b, New RectangleF(bounds.Location.X + 10, bounds.Location.Y + 10, e.DrawRectangle.Width, e.DrawRectangle.Height), sf)
        ' The font, format and brush are disposed after each use, because the handler runs once
        ' per page.
        fnt.Dispose()
        sf.Dispose()
        b.Dispose()


    End Sub
    ''' <summary>
    ''' For each page, draws "page of total" centred in the footer band. The current date and time
    ''' are right- and bottom-aligned at a point 100 units left of the band's right edge and 20
    ''' above its bottom.
    ''' </summary>
    Private Sub Pd_DrawGridPrintFooter(ByVal sender As Object, ByVal e As Syncfusion.GridHelperClasses.GridPrintHeaderFooterTemplateArgs)
        Dim bounds As Rectangle = e.DrawRectangle
        'draw page number in the center of footer rect
        Dim sf As StringFormat = New StringFormat()
        sf.LineAlignment = StringAlignment.Center
        sf.Alignment = StringAlignment.Center
        Dim f As Font = New Font("Arial", 8)

        Dim b As SolidBrush = New System.Drawing.SolidBrush(Color.Black)
        'Draw the Page No and Date
        e.Graphics.DrawString(String.Format("Pág. {0} de {1}", _
                                            e.PageNumber, e.PageCount), f, b, _
                                    Syncfusion.Windows.Forms.Grid.GridUtil.CenterPoint(bounds), sf)
        sf.LineAlignment = StringAlignment.Far
        sf.Alignment = StringAlignment.Far

        e.Graphics.DrawString(String.Format("Data: {0}", DateTime.Now), f, b, New Point(bounds.Right - 100, bounds.Bottom - 20), sf)
        sf.Dispose()
        f.Dispose()
        b.Dispose()
    End Sub
    ''' <summary>
    ''' Runs the same processing as the print buttons, then asks for a workbook path, writes the
    ''' table there and opens the file with its associated program.
    ''' </summary>
    Private Sub Bt_Excel_Click(sender As Object, e As EventArgs) Handles Bt_Excel.Click

        Dim dtTemp As New DataTable
        Dim bPode As Boolean = True

        Processamento(dtTemp, bPode)
        If bPode Then
            Dim sFicheiroExcel As String
            sFicheiroExcel = OpenFile_Excel()
            ' OpenFile_Excel returns Nothing on cancel, and in Visual Basic Nothing equals "" in a
            ' string comparison, so a cancelled dialog exits here.
            If sFicheiroExcel = "" Then Exit Sub
            Dim sExt() As String
            ' The extension is whatever follows the last dot. "mapa.XLS" is kept as it is, "mapa"
            ' becomes "mapa.xlsx", and "mapa.txt" becomes "mapa.txt.xlsx".
            sExt = Split(sFicheiroExcel, ".")
            If UBound(sExt) >= 1 Then
                If UCase(sExt(UBound(sExt))) = "XLS" Or UCase(sExt(UBound(sExt))) = "XLSX" Then

                Else
                    sFicheiroExcel = sFicheiroExcel + ".xlsx"
                End If
            Else
                sFicheiroExcel = sFicheiroExcel + ".xlsx"

            End If

            If sFicheiroExcel <> "" Then
                GravaExcel(sFicheiroExcel, dtTemp)
                Try
                    ' Opening the written file is best effort: any failure is shown in a message
                    ' box, and the saved file stays in place.
                    System.Diagnostics.Process.Start(sFicheiroExcel, 1)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "Mapas Análise")
                End Try
            End If
        End If


    End Sub
    ''' <summary>
    ''' CheckFileExists is False so a new file name can be typed. The filter matches names whose
    ''' extension starts with xls.
    ''' </summary>
    Public Function OpenFile_Excel() As String

        Dim openFile As OpenFileDialog = New OpenFileDialog
        With openFile
            .AddExtension = True
            .Filter = "Excel |*.xls*"
            .Multiselect = False
            .Title = "Selecione um Ficheiro"
            .CheckFileExists = False
            .CheckPathExists = True
            .FileName = ""
        End With


        If openFile.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Return openFile.FileName
        End If

        Return Nothing

    End Function
    ''' <summary>
    ''' Saves an empty one-sheet workbook at the path and reopens it. It then writes title rows,
    ''' headings, the table and a commission total, and saves again over the same path.
    ''' </summary>
    Public Sub GravaExcel(ByVal sFicheiroExcel As String, ByVal dtDetalheImp As Data.DataTable)


        Dim iNLin As Int64
        Dim iLinTit As Int16

        'Instancia Excel
        '-----------------------------------------------------------------------------
        Dim excelEngine As New ExcelEngine
        Dim xlApp As Syncfusion.XlsIO.IApplication = excelEngine.Excel
        Dim xlWb As IWorkbook
        Dim xlws As IWorksheet

        xlWb = xlApp.Workbooks.Create(1)
        xlWb.SaveAs(sFicheiroExcel)
        xlWb.Close()

        xlWb = xlApp.Workbooks.Open(sFicheiroExcel)
        xlws = xlWb.Worksheets(0)

        ' Rows 1, 3 and 5 are merged across A to M and centred as titles; row 6 holds the export
        ' date.
        With xlws
            'Titulo
            .Range("A1:A1").Value = "Mapa de Comissões"
            .Range("A1:M1").Merge()
            .Range("A1:M1").HorizontalAlignment = ExcelHAlign.HAlignCenter
            With .Range("A1:M1")

                .EntireRow.CellStyle.Font.Size = 20
                .EntireRow.CellStyle.Font.Bold = True
            End With
            ' Uses the year and months captured by Processamento, not the current state of the
            ' combos.
            .Range("A3:A3").Value = "Ano  " & iAno & "   Meses  " & sMeses(iMesI - 1) & "  a " & sMeses(iMesF - 1)
            .Range("A3:M3").Merge()
            .Range("A3:M3").HorizontalAlignment = ExcelHAlign.HAlignCenter
            With .Range("A3:M3")

                .EntireRow.CellStyle.Font.Size = 15
                .EntireRow.CellStyle.Font.Bold = True
            End With
            .Range("A5:A5").Value = "Comerciais " & Tb_Com_I.Text & "    " & Tb_Com_F.Text
            .Range("A5:M5").Merge()
            .Range("A5:M5").HorizontalAlignment = ExcelHAlign.HAlignCenter
            With .Range("A5:M5")

                .EntireRow.CellStyle.Font.Size = 15
                .EntireRow.CellStyle.Font.Bold = True
            End With

            .Range("A6:A6").Value = "Data: " & Format(Now(), "dd-MM-yyyy")

            'TITULO COLUNAS
            iLinTit = 8
            ' Headings sit on row 8 and data starts on row 9, so iNLin is the last data row: 20
            ' rows fill rows 9 to 28, giving iNLin 28.
            iNLin = dtDetalheImp.Rows.Count + iLinTit

            .Range("A" & iLinTit & ":A" & iLinTit).Value = "Período"
            .Range("B" & iLinTit & ":B" & iLinTit).Value = "Comercial"
            .Range("C" & iLinTit & ":C" & iLinTit).Value = "Tipo"
            .Range("D" & iLinTit & ":D" & iLinTit).Value = "Id.Doc."
            .Range("E" & iLinTit & ":E" & iLinTit).Value = "Data"
            .Range("F" & iLinTit & ":F" & iLinTit).Value = "Cliente"
            .Range("G" & iLinTit & ":G" & iLinTit).Value = "Nome Cliente"
            .Range("H" & iLinTit & ":H" & iLinTit).Value = "No.Jantes"
            .Range("I" & iLinTit & ":I" & iLinTit).Value = "Tp.Com."
            .Range("J" & iLinTit & ":J" & iLinTit).Value = "Doc."
            .Range("K" & iLinTit & ":K" & iLinTit).Value = "Com.Unit."
            .Range("L" & iLinTit & ":L" & iLinTit).Value = "Valor"
            .Range("M" & iLinTit & ":M" & iLinTit).Value = "Vlr.Com."


            ' Formats and widths cover the heading row through the last data row of each column.
            .Range("A" & iLinTit & ":A" & iNLin).NumberFormat = "@"
            .Range("A" & iLinTit & ":A" & iNLin).ColumnWidth = 10
            .Range("B" & iLinTit & ":B" & iNLin).NumberFormat = "@"
            .Range("B" & iLinTit & ":B" & iNLin).ColumnWidth = 15
            .Range("C" & iLinTit & ":C" & iNLin).NumberFormat = "@"
            .Range("C" & iLinTit & ":C" & iNLin).ColumnWidth = 10
            .Range("D" & iLinTit & ":D" & iNLin).NumberFormat = "@"
            .Range("D" & iLinTit & ":D" & iNLin).ColumnWidth = 20
            .Range("E" & iLinTit & ":E" & iNLin).NumberFormat = "dd-MM-yyyyy"
            .Range("E" & iLinTit & ":E" & iNLin).ColumnWidth = 10
            .Range("F" & iLinTit & ":F" & iNLin).NumberFormat = "@"
            .Range("F" & iLinTit & ":F" & iNLin).ColumnWidth = 15
            .Range("G" & iLinTit & ":G" & iNLin).NumberFormat = "@"
            .Range("G" & iLinTit & ":G" & iNLin).ColumnWidth = 50
            .Range("H" & iLinTit & ":H" & iNLin).NumberFormat = "### ### ##0.00;-### ### ##0.00;;@"
            .Range("H" & iLinTit & ":H" & iNLin).ColumnWidth = 10
            .Range("I" & iLinTit & ":I" & iNLin).NumberFormat = "@"
            ' Width 0 hides column I (Tp.Com.), just as the grid hides TipoCom.
            .Range("I" & iLinTit & ":I" & iNLin).ColumnWidth = 0
            .Range("J" & iLinTit & ":J" & iNLin).NumberFormat = "@"
            .Range("J" & iLinTit & ":J" & iNLin).ColumnWidth = 15
            .Range("K" & iLinTit & ":K" & iNLin).NumberFormat = "### ### ##0.00;-### ### ##0.00;;@"
            .Range("K" & iLinTit & ":K" & iNLin).ColumnWidth = 12
            .Range("L" & iLinTit & ":L" & iNLin).NumberFormat = "### ### ##0.00;-### ### ##0.00;;@"
            .Range("L" & iLinTit & ":L" & iNLin).ColumnWidth = 12
            .Range("M" & iLinTit & ":M" & iNLin).NumberFormat = "### ### ##0.00;-### ### ##0.00;;@"
            .Range("M" & iLinTit & ":M" & iNLin).ColumnWidth = 12


            ' The table is imported at row 9, column A, without its own header row. Its columns
            ' fill A rightward in table order, so they line up with the headings only while the
            ' table keeps that order.
            .ImportDataTable(dtDetalheImp, False, iLinTit + 1, 1)

            .Range("A" & iLinTit & ":M" & iLinTit).HorizontalAlignment = ExcelHAlign.HAlignCenter
            With .Range("A" & iLinTit & ":M" & iLinTit)
                .EntireRow.CellStyle.Font.Bold = True
            End With

            ' The total label goes in column G and the sum in column M, two rows below the last
            ' data row. With iNLin 28 both land on row 30, and the formula is =SUM(M9:M28).
            .Range("G" & iNLin + 2 & ":G" & iNLin + 2).Value = "Total"
            .Range("G" & iNLin + 2 & ":G" & iNLin + 2).HorizontalAlignment = ExcelHAlign.HAlignCenter
            With .Range("G" & iNLin + 2 & ":G" & iNLin + 2)
                .EntireRow.CellStyle.Font.Size = 10
                .EntireRow.CellStyle.Font.Bold = True
            End With
            Dim sForm1 As String
            Dim sForm2 As String

            sForm1 = "M" & iLinTit + 1
            sForm2 = "M" & iNLin

            .Range("M" & iNLin + 2).Formula = "=SUM(" & sForm1 & ":" & sForm2 & ")"

        End With

        ' Saved over the same path, then the engine is disposed to release the workbook.
        xlWb.SaveAs(sFicheiroExcel)
        xlWb.Close()
        excelEngine.Dispose()


    End Sub
    ''' <summary>
    ''' True when VerificaFT returns at least one row for the document type. ProcessarRecibos calls
    ''' it once per receipt line to decide whether the line is processed.
    ''' </summary>
    Function FT(ByVal sTpDoc As String) As Boolean


        Dim dtDados As DataTable = oComiss.VerificaFT(sTpDoc)

        If dtDados.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Reads four keys from the Diversos section of the settings file that LigaBD uses. Recibos and
    ''' Ordens become OR lists of type comparisons, Guias keeps only its first comma-separated
    ''' entry, and ExcluirRecibos is kept as read.
    ''' </summary>
    Public Sub LerParametros()

        '-----------------------------------------------------------------------------------------------
        Dim sCaminho As String
        Dim sTemp As String
        Dim sTempSplit() As String
        '-----------------------------------------------------------------------------------------------

        sCaminho = System.Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO\" & sFicheiroisi & ".isi"
        Dim myIni As New Geral.ini With {.FicheiroIni = sCaminho}
        sTemp = myIni.Ler("Diversos", "Recibos")
        ' Splitting an empty setting yields one empty entry, which Descodifica_Comum skips.
        ' sWhereRec then stays empty, and the load routine falls back to its default.
        sTempSplit = Split(sTemp, ",")
        sWhereRec = ""
        Descodifica_Comum(sTempSplit, sWhereRec)
        '---------------------------------------------------
        sTemp = myIni.Ler("Diversos", "Guias")
        sTempSplit = Split(sTemp, ",")
        sWhereGTC = ""

        ' Index 0 always exists after Split, so an empty Guias value gives an empty prefix rather
        ' than an error.
        sWhereGTC = sTempSplit(0)
        '------------------------------------------------
        sTemp = myIni.Ler("Diversos", "Ordens")
        sTempSplit = Split(sTemp, ",")
        sWhereOrdens = ""
        Descodifica_Comum(sTempSplit, sWhereOrdens)
        '------------------------------------------------
        sTemp = myIni.Ler("Diversos", "ExcluirRecibos")
        sExcluirRec = sTemp


    End Sub
    ''' <summary>
    ''' Appends one c.Tpdoc comparison per non-empty entry, with apostrophes doubled for SQL. OR is
    ''' added only when a later non-empty entry follows, so blanks and trailing commas leave no
    ''' dangling OR. For example, {"A", "", "B", ""} gives "c.Tpdoc= 'A'  OR c.Tpdoc= 'B' ".
    ''' </summary>
    Public Sub Descodifica_Comum(ByVal sTemp() As String, ByRef sWhere As String)

        Dim x, y As Int16

        y = UBound(sTemp)
        For x = 0 To y

            If sTemp(x) > "" Then
                sWhere = sWhere & "c.Tpdoc= '" & sTemp(x).Replace("'", "''") & "' "
                ' Looks ahead past the current entry for any non-empty one; only then is the
                ' separator added.
                If sTemp.Skip(x + 1).Any(Function(t) t > "") Then
                    sWhere = sWhere & " OR "
                End If
            End If
        Next
    End Sub


    Private Sub bt_Imp_Click_1(sender As Object, e As EventArgs) Handles bt_Imp.Click

    End Sub
End Class
