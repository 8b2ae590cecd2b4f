' Builds an annual cost map. The costs for the year typed in Tb_Ano are read through
' oDados.LerCustos and pivoted into dtFinal, with one row per cost centre and one column per
' month. The result is shown in a browse-only grouping grid with a totals row. On load the form
' first resolves the database connection from an .isi settings file under the PUBLIC folder and,
' when that succeeds, stores it in mySession, then loads the current year. Changing the year
' re-runs CriaDataTable and Processar through the bValidar flag, which keyboard handling arms and
' the Validating and LostFocus handlers consume. dtFinal is also the source for the Excel export,
' and the grid it fills is what gets printed and what opens the detail form on double-click.
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.XlsIO
Imports Syncfusion.Grouping
Imports Syncfusion.GridHelperClasses

Public Class MapaAnual

    ''' <summary>
    ''' Holds the application product name, which LigaBD uses as the base name of the settings file,
    ''' giving PUBLIC\LORVENO\&lt;product name&gt;.isi.
    ''' </summary>
    Dim sFicheiroisi As String
    Dim sPercurso As String
    Dim myQueroSair As Boolean = False
    ''' <summary>
    ''' Any key press on the form sets this to True, Enter sets it again and Escape clears it;
    ''' Tb_Ano_Validating only reloads while it is True and then clears it, so one edit triggers one
    ''' reload.
    ''' </summary>
    Dim bValidar As Boolean = False 'enquanto está a false ele NÃO valida

    ''' <summary>
    ''' Data access object whose LerCustos(year) supplies the flat cost rows that Processar pivots.
    ''' </summary>
    Dim oDados As New Cl_Dados


    ''' <summary>
    ''' Pivoted result shared by the grid DataSource, the Excel export and the double-click handler;
    ''' its column order (CCusto, Descr, twelve months, Tot) is what the Mes + 1 indexing in
    ''' Processar and the A to O Excel layout rely on.
    ''' </summary>
    Dim dtFinal As New DataTable



#Region "Eventos"


    ''' <summary>
    ''' Order matters here: LigaBD must set up mySession before any data is read, Limpar hides the
    ''' grid until there is data, and CriaDataTable must supply an empty dtFinal before Processar
    ''' appends rows to it.
    ''' </summary>
    Private Sub MapaAnual_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        sFicheiroisi = Application.ProductName

        LigaBD()

        ' Centres the form in the screen working area using integer division; e.g. a working area
        ' 1040 pixels high and a form 600 high give Top = 520 - 300 = 220.
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        bValidar = False

        ' Label6 shows the running assembly version.
        Label6.Text = "Versão: " & My.Application.Info.Version.ToString    ' Application version

        Limpar()
        CriaDataTable()

        ' The current year is filled in straight away, so the map opens populated without any user
        ' input.
        Tb_Ano.Text = Year(Now)

        Processar()

    End Sub

    ''' <summary>
    ''' Resolves the settings file, makes sure it holds connection details, and copies the resulting
    ''' connection into mySession. If the file is missing, or any of the server, username, password
    ''' or company entries reads empty, Geral.Base.Ligacaodados_Criar is called with its path. When
    ''' that returns False, the End statement terminates the whole application rather than opening
    ''' the form without a database.
    ''' </summary>
    Private Sub LigaBD()


        Dim sFicheiro As String = String.Empty
        Dim myIni As Geral.ini

        ' KeyPreview routes key presses to MapaAnual_KeyDown before the focused control sees them,
        ' which is how Enter and Escape act as Tab and Shift+Tab across the whole form.
        Me.KeyPreview = True


        '###################
        ' para não dar erro de não haver pasta
        Dim [myBase] As New Geral.Base
        ' The LORVENO folder under the PUBLIC profile is created up front so the settings file can
        ' be created or read inside it.
        [myBase].Directoria_Criar(Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO")
        [myBase] = Nothing
        '##########################


        sFicheiro = Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO\" & sFicheiroisi & ".isi"


        ' mySession is replaced by a new session object on each call; until the connection is
        ' resolved below, it carries only the settings file path.
        mySession = New cl_sessao
        mySession.FicheiroIni = sFicheiro


        Dim sConnectionString As String = String.Empty
        Dim sServidor As String = String.Empty
        Dim sSqlUser As String = String.Empty
        Dim sSqlPassword As String = String.Empty
        Dim sBasedados As String = String.Empty

        myIni = New Geral.ini
        myIni.FicheiroIni = sFicheiro


        If Not System.IO.File.Exists(mySession.FicheiroIni.ToString) Then

            Dim oBaseCriar As New Geral.Base
            If Not oBaseCriar.Ligacaodados_Criar(mySession.FicheiroIni.ToString) Then
                oBaseCriar = Nothing
                End
            End If
        Else

            If myIni.Ler("SQL", "Servidor", False) = "" Or myIni.Ler("Sql", "Username", False) = "" Or myIni.Ler("Sql", "Password", False) = "" Or myIni.Ler("Sql", "Empresa", False) = "" Then

                Dim oBaseCriar As New Geral.Base
                If Not oBaseCriar.Ligacaodados_Criar(mySession.FicheiroIni.ToString) Then
                    oBaseCriar = Nothing
                    End
                End If

            End If

        End If


        Dim oBase As New Geral.Base
        ' The five empty strings are handed to LigacaoBaseDados together with the settings path.
        ' Their values are copied into mySession only when the call returns True, so on False the
        ' session keeps just its FicheiroIni.
        If oBase.LigacaoBaseDados(sConnectionString, sServidor, sSqlUser, sSqlPassword, sBasedados, mySession.FicheiroIni.ToString) Then
            With mySession
                .ConnectionString = sConnectionString
                .Servidor = sServidor.ToString
                .SqlUser = sSqlUser.ToString
                .SqlPassword = sSqlPassword.ToString
                .NomeBaseDados = sBasedados
                ' FicheiroIni is rebuilt from the same PUBLIC path and product name, giving the
                ' same value as sFicheiro.
                .FicheiroIni = Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO\" & sFicheiroisi & ".isi"
            End With
        End If

        oBase = Nothing
        Dim oGeral As New Geral.Sistema

        oGeral = Nothing
        oBase = Nothing
    End Sub

    ''' <summary>
    ''' Recreates dtFinal as an empty table with fifteen columns at fixed positions: 0 CCusto, 1
    ''' Descr, 2 to 13 Jan to Dez, 14 Tot. Processar writes months by position, so inserting or
    ''' reordering columns here shifts every month value, and the Excel export maps the same
    ''' positions to columns A to O. Replacing the table is what keeps a reload from appending to
    ''' the previous rows.
    ''' </summary>
    Public Sub CriaDataTable()

        dtFinal = New DataTable()

        Dim sNomeComuna As String = "CCusto"
        dtFinal.Columns.Add(sNomeComuna, GetType(String))

        sNomeComuna = "Descr"
        dtFinal.Columns.Add(sNomeComuna, GetType(String))

        sNomeComuna = "Jan"
        dtFinal.Columns.Add(sNomeComuna, GetType(Decimal))

        sNomeComuna = "Fev"
        dtFinal.Columns.Add(sNomeComuna, GetType(Decimal))

        sNomeComuna = "Mar"
        dtFinal.Columns.Add(sNomeComuna, GetType(Decimal))

        sNomeComuna = "Abr"
        dtFinal.Columns.Add(sNomeComuna, GetType(Decimal))

        sNomeComuna = "Mai"
        dtFinal.Columns.Add(sNomeComuna, GetType(Decimal))

        sNomeComuna = "Jun"
        dtFinal.Columns.Add(sNomeComuna, GetType(Decimal))

        sNomeComuna = "Jul"
        dtFinal.Columns.Add(sNomeComuna, GetType(Decimal))

        sNomeComuna = "Ago"
        dtFinal.Columns.Add(sNomeComuna, GetType(Decimal))

        sNomeComuna = "Set"
        dtFinal.Columns.Add(sNomeComuna, GetType(Decimal))

        sNomeComuna = "Out"
        dtFinal.Columns.Add(sNomeComuna, GetType(Decimal))

        sNomeComuna = "Nov"
        dtFinal.Columns.Add(sNomeComuna, GetType(Decimal))

        sNomeComuna = "Dez"
        dtFinal.Columns.Add(sNomeComuna, GetType(Decimal))

        ' Processar never writes Tot; the grid defines an expression field named Tot, and the
        ' Excel export overwrites column O with SUM formulas.
        sNomeComuna = "Tot"
        dtFinal.Columns.Add(sNomeComuna, GetType(Decimal))

    End Sub

    ''' <summary>
    ''' Pivots the flat rows that LerCustos returns for the year in Tb_Ano into dtFinal, one row per
    ''' cost centre, then shows the grid; when nothing comes back it hides the grid and tells the
    ''' user. A new dtFinal row starts whenever CCusto differs from the previous source row, so the
    ''' source must be grouped by CCusto, and a centre appearing in two separate runs produces two
    ''' rows. dtFinal must already be empty (CriaDataTable), because rows are only ever added.
    ''' </summary>
    Public Sub Processar()

        Dim oTb As DataTable
        oTb = oDados.LerCustos(Tb_Ano.Text)

        ' Sentinel meaning no source row has been handled yet. While it is in place, the first
        ' source row takes the Else branch and fills the row created before the loop instead of
        ' adding an empty one.
        Dim sCCusto As String = "$$#%&"
        Dim Mes As Short
        Dim rwNovaLinha As DataRow
        Dim Valor As Decimal = 0

        If oTb.Rows.Count > 0 Then
            '#########################################
            ' Começa a criação da DataTable a partir da tabela anterior
            rwNovaLinha = dtFinal.NewRow()
            For Each dr In oTb.Rows
                ' Worked example: source rows (100, Mes 1, 50), (100, Mes 3, 20), (200, Mes 1,
                ' 10). The first two fill one row with Jan 50 and Mar 20. At the third row CCusto
                ' changes, so the 100 row is added, and a new row for 200 gets Jan 10; that row is
                ' added after the loop.
                If sCCusto <> dr("CCusto") And sCCusto <> "$$#%&" Then
                    dtFinal.Rows.Add(rwNovaLinha)
                    rwNovaLinha = dtFinal.NewRow()
                    rwNovaLinha("CCusto") = dr("CCusto")
                    rwNovaLinha("Descr") = dr("NomeCCusto")
                    Mes = dr("Mes")
                    ' Mes + 1 turns the month number into a column position: Mes 1 goes to index 2
                    ' (Jan) and Mes 12 to index 13 (Dez), while Mes 0 would write into Descr and
                    ' Mes 13 into Tot. A repeated month for the same centre overwrites the earlier
                    ' value instead of adding to it, and months with no source row stay DBNull.
                    rwNovaLinha(Mes + 1) = dr("Valor")

                    sCCusto = dr("CCusto")
                    Valor = dr("Valor")


                Else
                    rwNovaLinha("CCusto") = dr("CCusto")
                    rwNovaLinha("Descr") = dr("NomeCCusto")
                    Mes = dr("Mes")
                    rwNovaLinha(Mes + 1) = dr("Valor")


                    sCCusto = dr("CCusto")
                    Valor = dr("Valor")
                End If

            Next
            ' The last row is still pending when the loop ends and is added here.
            dtFinal.Rows.Add(rwNovaLinha)
            '#########################################


            CarregaGrelha()


        Else
            ' Empty result: bValidar is cleared, the grid and export buttons are hidden, and focus
            ' returns to the year box so another year can be typed.
            bValidar = False
            Grid.Visible = False
            Limpar()
            MsgBox("Não existe informação para as condições solicitadas!", MsgBoxStyle.Information, "Mapas Análise")
            Tb_Ano.Select()

        End If


    End Sub

    ''' <summary>
    ''' Shows the grid, applies the general grid look with all three permissions False, then binds
    ''' dtFinal and configures the columns; the export and cancel buttons only become visible once
    ''' there is data for them to act on.
    ''' </summary>
    Public Sub CarregaGrelha()
        Grid.Visible = True
        ActGrelha(Grid, False, False, False)
        ActGrelhaCampos()

        btCancGerar.Visible = True
        Bt_Excel.Visible = True

    End Sub

    ''' <summary>
    ''' Any key press on the form arms bValidar, so typing a new year lets the next Validating of
    ''' Tb_Ano reload the map. Enter is swallowed and replaced by Tab to move forward. Escape is
    ''' replaced by Shift+Tab to move back and disarms bValidar, so leaving the box with Escape does
    ''' not reload.
    ''' </summary>
    Private Sub MapaAnual_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        bValidar = True
        '############################################
        ' Enter para o TAB
        '############################################
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
            bValidar = True
        End If

        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            SendKeys.Send("+{TAB}")
            bValidar = False
        End If

    End Sub

    ''' <summary>
    ''' Applies the shared look and behaviour of the grid: Office2016 colourful style, fixed
    ''' 20-pixel record and header rows, no column sorting, single-row selection and no group
    ''' caption. The three flags set the add, remove and edit permissions of the table descriptor,
    ''' while BrowseOnly is always set to True.
    ''' </summary>
    Public Sub ActGrelha(ByVal Grid As GridGroupingControl, ByVal bPodeAdicionar As Boolean, ByVal bPodeApagar As Boolean, ByVal bPodeEditar As Boolean)

        With Grid

            .GridVisualStyles = Syncfusion.Windows.Forms.GridVisualStyles.Office2016Colorful

            .EnableAutoSize = True
            .Table.DefaultRecordRowHeight = 20
            .Table.DefaultColumnHeaderRowHeight = 20
            .AllowedOptimizations = EngineOptimizations.DisableCounters
            .TableOptions.AllowSortColumns = False
            .TableOptions.ListBoxSelectionMode = System.Windows.Forms.SelectionMode.One
            .TableOptions.ListBoxSelectionColorOptions = GridListBoxSelectionColorOptions.ApplySelectionColor
            .TableDescriptor.AllowEdit = bPodeEditar
            .TableDescriptor.AllowNew = bPodeAdicionar
            .TableDescriptor.AllowRemove = bPodeApagar
            .TopLevelGroupOptions.ShowCaption = False
            .BorderStyle = BorderStyle.None
            .BrowseOnly = True


        End With

    End Sub

    ''' <summary>
    ''' Binds dtFinal to the grid, then configures each column by name, adds a computed Tot field
    ''' and one totals row. The column names must match those created in CriaDataTable. It runs
    ''' after every successful Processar, so it is applied again on each reload.
    ''' </summary>
    Public Sub ActGrelhaCampos()


        With Grid

            '############################################
            '##########  CAMPOS A APRESENTAR
            .DataSource = dtFinal
            ' Selection covers whole rows and is drawn as a translucent BlueViolet highlight.
            .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend
            .TableModel.Options.AlphaBlendSelectionColor = Color.BlueViolet
            .TopLevelGroupOptions.ShowCaption = False


            '############################################

            .TableDescriptor.Columns("CCusto").Width = 75
            .TableDescriptor.Columns("CCusto").HeaderText = "C.Custo"
            .TableDescriptor.Columns("CCusto").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("CCusto").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle


            .TableDescriptor.Columns("Descr").Width = 252
            .TableDescriptor.Columns("Descr").HeaderText = "Nome Centro Custo"
            .TableDescriptor.Columns("Descr").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Descr").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle


            .TableDescriptor.Columns("Jan").Width = 85
            .TableDescriptor.Columns("Jan").HeaderText = "Jan"
            .TableDescriptor.Columns("Jan").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Jan").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' The format has positive, negative and zero sections; the zero section is a literal
            ' space, so a zero amount shows as a blank cell. The same pattern is used for every
            ' month column and for the total.
            .TableDescriptor.Columns("Jan").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

            .TableDescriptor.Columns("Fev").Width = 85
            .TableDescriptor.Columns("Fev").HeaderText = "Fev"
            .TableDescriptor.Columns("Fev").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Fev").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Fev").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

            .TableDescriptor.Columns("Mar").Width = 85
            .TableDescriptor.Columns("Mar").HeaderText = "Mar"
            .TableDescriptor.Columns("Mar").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Mar").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Mar").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

            .TableDescriptor.Columns("Abr").Width = 85
            .TableDescriptor.Columns("Abr").HeaderText = "Abr"
            .TableDescriptor.Columns("Abr").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Abr").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Abr").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

            .TableDescriptor.Columns("Mai").Width = 85
            .TableDescriptor.Columns("Mai").HeaderText = "Mai"
            .TableDescriptor.Columns("Mai").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Mai").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Mai").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

            .TableDescriptor.Columns("Jun").Width = 85
            .TableDescriptor.Columns("Jun").HeaderText = "Jun"
            .TableDescriptor.Columns("Jun").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Jun").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Jun").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

            .TableDescriptor.Columns("Jul").Width = 85
            .TableDescriptor.Columns("Jul").HeaderText = "Jul"
            .TableDescriptor.Columns("Jul").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Jul").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Jul").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

            .TableDescriptor.Columns("Ago").Width = 85
            .TableDescriptor.Columns("Ago").HeaderText = "Ago"
            .TableDescriptor.Columns("Ago").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Ago").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Ago").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

            .TableDescriptor.Columns("Set").Width = 85
            .TableDescriptor.Columns("Set").HeaderText = "Set"
            .TableDescriptor.Columns("Set").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Set").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Set").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

            .TableDescriptor.Columns("Out").Width = 85
            .TableDescriptor.Columns("Out").HeaderText = "Out"
            .TableDescriptor.Columns("Out").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Out").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Out").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

            .TableDescriptor.Columns("Nov").Width = 85
            .TableDescriptor.Columns("Nov").HeaderText = "Nov"
            .TableDescriptor.Columns("Nov").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Nov").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Nov").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

            .TableDescriptor.Columns("Dez").Width = 85
            .TableDescriptor.Columns("Dez").HeaderText = "Dez"
            .TableDescriptor.Columns("Dez").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Dez").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Dez").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

            ' Tot is defined as a grid expression field that adds the twelve month columns of each
            ' record as System.Double, since Processar never writes a total into dtFinal.
            Dim expFild As ExpressionFieldDescriptor = New ExpressionFieldDescriptor("Tot", "([Jan] +[Fev]+[Mar]+[Abr]+[Mai]+[Jun]+[Jul]+[Ago]+[Set]+[Out]+[Nov]+[Dez])", "System.Double")
            .TableDescriptor.ExpressionFields.AddRange(New ExpressionFieldDescriptor() {expFild})
            .TableDescriptor.Columns("Tot").Width = 85
            .TableDescriptor.Columns("Tot").HeaderText = "Total"
            .TableDescriptor.Columns("Tot").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Tot").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Tot").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"


            .TableDescriptor.SummaryRows = Nothing

            '-------------------------------------------------
            Dim sumcJan As GridSummaryColumnDescriptor = New GridSummaryColumnDescriptor()
            ' Each summary column sums one data member; the pattern sits inside {Sum:...} so the
            ' Sum value of the aggregate is the one formatted, blank when zero as in the cells.
            sumcJan.DataMember = "Jan"
            sumcJan.Format = "{Sum:### ### ##0.00;;' '}"
            sumcJan.Name = "TotalJan"
            ' DoubleAggregate computes the aggregates as Double, so the Decimal month values are
            ' summed in Double.
            sumcJan.SummaryType = SummaryType.DoubleAggregate
            sumcJan.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Right

            Dim sumcFev As GridSummaryColumnDescriptor = New GridSummaryColumnDescriptor()
            sumcFev.DataMember = "Fev"
            sumcFev.Format = "{Sum:### ### ##0.00;;' '}"
            sumcFev.Name = "TotalFev"
            sumcFev.SummaryType = SummaryType.DoubleAggregate
            sumcFev.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Right

            Dim sumcMar As GridSummaryColumnDescriptor = New GridSummaryColumnDescriptor()
            sumcMar.DataMember = "Mar"
            sumcMar.Format = "{Sum:### ### ##0.00;;' '}"
            sumcMar.Name = "TotalMar"
            sumcMar.SummaryType = SummaryType.DoubleAggregate
            sumcMar.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Right

            Dim sumcAbr As GridSummaryColumnDescriptor = New GridSummaryColumnDescriptor()
            sumcAbr.DataMember = "Abr"
            sumcAbr.Format = "{Sum:### ### ##0.00;;' '}"
            sumcAbr.Name = "TotalAbr"
            sumcAbr.SummaryType = SummaryType.DoubleAggregate
            sumcAbr.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Right

            Dim sumcMai As GridSummaryColumnDescriptor = New GridSummaryColumnDescriptor()
            sumcMai.DataMember = "Mai"
            sumcMai.Format = "{Sum:### ### ##0.00;;' '}"
            sumcMai.Name = "TotalMai"
            sumcMai.SummaryType = SummaryType.DoubleAggregate
            sumcMai.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Right

            Dim sumcJun As GridSummaryColumnDescriptor = New GridSummaryColumnDescriptor()
            sumcJun.DataMember = "Jun"
            sumcJun.Format = "{Sum:### ### ##0.00;;' '}"
            sumcJun.Name = "TotalJun"
            sumcJun.SummaryType = SummaryType.DoubleAggregate
            sumcJun.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Right

            Dim sumcJul As GridSummaryColumnDescriptor = New GridSummaryColumnDescriptor()
            sumcJul.DataMember = "Jul"
            sumcJul.Format = "{Sum:### ### ##0.00;;' '}"
            sumcJul.Name = "TotalJul"
            sumcJul.SummaryType = SummaryType.DoubleAggregate
            sumcJul.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Right

            Dim sumcAgo As GridSummaryColumnDescriptor = New GridSummaryColumnDescriptor()
            sumcAgo.DataMember = "Ago"
            sumcAgo.Format = "{Sum:### ### ##0.00;;' '}"
            sumcAgo.Name = "TotalAgo"
            sumcAgo.SummaryType = SummaryType.DoubleAggregate
            sumcAgo.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Right

            Dim sumcSet As GridSummaryColumnDescriptor = New GridSummaryColumnDescriptor()
            sumcSet.DataMember = "Set"
            sumcSet.Format = "{Sum:### ### ##0.00;;' '}"
            sumcSet.Name = "TotalSet"
            sumcSet.SummaryType = SummaryType.DoubleAggregate
            sumcSet.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Right


            Dim sumcOut As GridSummaryColumnDescriptor = New GridSummaryColumnDescriptor()
            sumcOut.DataMember = "Out"
            sumcOut.Format = "{Sum:### ### ##0.00;;' '}"
            sumcOut.Name = "TotalOut"
            sumcOut.SummaryType = SummaryType.DoubleAggregate
            sumcOut.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Right

            Dim sumcNov As GridSummaryColumnDescriptor = New GridSummaryColumnDescriptor()
            sumcNov.DataMember = "Nov"
            sumcNov.Format = "{Sum:### ### ##0.00;;' '}"
            sumcNov.Name = "TotalNov"
            sumcNov.SummaryType = SummaryType.DoubleAggregate
            sumcNov.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Right

            Dim sumcDez As GridSummaryColumnDescriptor = New GridSummaryColumnDescriptor()
            sumcDez.DataMember = "Dez"
            sumcDez.Format = "{Sum:### ### ##0.00;;' '}"
            sumcDez.Name = "TotalDez"
            sumcDez.SummaryType = SummaryType.DoubleAggregate
            sumcDez.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Right

            Dim sumcTot As GridSummaryColumnDescriptor = New GridSummaryColumnDescriptor()
            sumcTot.DataMember = "Tot"
            sumcTot.Format = "{Sum:### ### ##0.00;;' '}"
            sumcTot.Name = "TotalTot"
            sumcTot.SummaryType = SummaryType.DoubleAggregate
            sumcTot.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Right

            ' One summary row captioned Totais carries thirteen sums, the twelve months plus Tot.
            ' The constructor takes Jan, the other twelve are added after it, and the row is
            ' tinted light yellow.
            Dim sumr As GridSummaryRowDescriptor = New GridSummaryRowDescriptor("row 1", "Totais", sumcJan)
            sumr.SummaryColumns.AddRange(New GridSummaryColumnDescriptor() {sumcFev, sumcMar, sumcAbr, sumcMai, sumcJun, sumcJul, sumcAgo, sumcSet, sumcOut, sumcNov, sumcDez, sumcTot})
            sumr.Appearance.AnySummaryCell.Interior = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.FromArgb(255, 231, 162))

            .TableDescriptor.SummaryRows.Add(sumr)

        End With


    End Sub

    ''' <summary>
    ''' Both the exit button and the Closing handler let the form close.
    ''' </summary>
    Private Sub Bt_sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_sair.Click
        myQueroSair = True
        Me.Close()
    End Sub


    ''' <summary>
    ''' e.Cancel is always False, so nothing in this handler can keep the form open.
    ''' </summary>
    Private Sub MapaAnual_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        myQueroSair = True
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Returns to year entry: hides the grid and the export and cancel buttons without touching
    ''' dtFinal, which is only rebuilt on the next reload.
    ''' </summary>
    Private Sub btCancGerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancGerar.Click

        myQueroSair = True

        Limpar()
        Tb_Ano.Select()

    End Sub

    ''' <summary>
    ''' Hides only the grid and the two buttons; dtFinal and the year text remain as they are.
    ''' </summary>
    Public Sub Limpar()


        Grid.Visible = False

        btCancGerar.Visible = False
        Bt_Excel.Visible = False

    End Sub

    ''' <summary>
    ''' Reloads only while bValidar is armed. CriaDataTable empties dtFinal first so Processar does
    ''' not append to the previous rows, then the flag is cleared so the same edit is not processed
    ''' twice. e.Cancel is never set, so focus always leaves the box.
    ''' </summary>
    Private Sub Tb_Ano_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Tb_Ano.Validating

        If bValidar Then

            CriaDataTable()

            Processar()

            bValidar = False

        End If

    End Sub

    ''' <summary>
    ''' Covers focus changes where LostFocus arrives before Validating, such as mouse clicks.
    ''' Whichever handler runs first while bValidar is True does the reload and clears the flag, so
    ''' the other one skips it. The EventArgs of this handler are passed as the sender and a new
    ''' CancelEventArgs is created, because Tb_Ano_Validating reads neither.
    ''' </summary>
    Private Sub Tb_Ano_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_Ano.LostFocus
        Dim ee As New System.ComponentModel.CancelEventArgs
        If bValidar = True Then

            bValidar = True
            Tb_Ano_Validating(e, ee)
            bValidar = False


        End If
    End Sub

    ''' <summary>
    ''' Asks for a target file, makes sure it ends in .xls or .xlsx, writes the map there with
    ''' GravaExcel, then opens the file with its associated program. Only the text after the last
    ''' dot is checked, case-insensitively: 'mapa.xlsx' stays as it is, 'C:\dados\mapa' becomes
    ''' 'C:\dados\mapa.xlsx', and 'mapa.csv' becomes 'mapa.csv.xlsx'.
    ''' </summary>
    Private Sub Bt_Excel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Excel.Click


        Dim sFicheiro As String
        Dim sFich As String
        Dim S() As String
        sFicheiro = OpenFile_Excel()
        ' When the dialog is cancelled, OpenFile_Excel returns Nothing. Split then yields one
        ' empty element and sFich stays Nothing, which compares equal to "" in Visual Basic, so
        ' nothing is saved.
        S = Split(sFicheiro, ".")
        sFich = sFicheiro
        If sFich <> "" Then
            If UBound(S) >= 1 Then
                If UCase(S(UBound(S))) = "XLS" Or UCase(S(UBound(S))) = "XLSX" Then
                Else
                    sFich = sFich & ".xlsx"
                End If
            Else
                sFich = sFich & ".xlsx"
            End If
        End If

        If sFich <> "" Then
            GravaExcel(sFich)
            ' Only starting the saved file is guarded here; an exception thrown by GravaExcel
            ' itself is not caught.
            Try
                Process.Start(sFich, 1)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "Mapas Análise")
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Uses an open dialog as a save picker: CheckFileExists is False so a new file name can be
    ''' typed, but the folder must exist. Returns the chosen path, or Nothing when the dialog is not
    ''' confirmed with OK.
    ''' </summary>
    Public Function OpenFile_Excel() As String

        Dim OpenDialog As New OpenFileDialog
        With OpenDialog
            .AddExtension = True
            .Filter = "Excel |*.xls*"
            .Multiselect = False
            .Title = "Selecione um Ficheiro"
            .CheckFileExists = False
            .CheckPathExists = True
            .FileName = ""
        End With

        If OpenDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return OpenDialog.FileName
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Writes the map to an Excel file with XlsIO. The workbook is first created with one sheet,
    ''' saved to the path and closed, then opened again from that path and filled, so an existing
    ''' file at the path is replaced. Layout: title in row 1, year in row 3, date in row 4, headers
    ''' in row 6, one row per dtFinal row from row 7, one blank row, then a totals row.
    ''' </summary>
    Public Sub GravaExcel(ByVal sFicheiroExcel As String)


        ' Inicializa o motor do Excel
        Dim excelEngine As ExcelEngine = New ExcelEngine()
        Dim application As IApplication = excelEngine.Excel

        Dim workbook As IWorkbook = application.Workbooks.Create(1)

        workbook.SaveAs(sFicheiroExcel)
        workbook.Close()


        Dim Workbook1 As IWorkbook = application.Workbooks.Open(sFicheiroExcel)
        Dim sheet As IWorksheet = Workbook1.Worksheets(0)

        sheet.Range("A1:A1").Value = "Mapa Anual de Custos"
        ' The title is merged across A to O, the fifteen columns that correspond to the fifteen
        ' columns of dtFinal.
        sheet.Range("A1:O1").Merge()
        sheet.Range("A1:O1").HorizontalAlignment = ExcelHAlign.HAlignCenter
        With sheet.Range("A1:O1")
            .EntireRow.CellStyle.Font.Size = 20
            .EntireRow.CellStyle.Font.Bold = True
        End With

        sheet.Range("A3:O3").Value = "Ano " & Tb_Ano.Text
        sheet.Range("A3:O3").Merge()
        sheet.Range("A3:O3").HorizontalAlignment = ExcelHAlign.HAlignCenter
        With sheet.Range("A3:O3")
            .EntireRow.CellStyle.Font.Size = 15
            .EntireRow.CellStyle.Font.Bold = True
        End With

        sheet.Range("A4:A4").Value = "Data: " & Format(Now, "dd-MM-yyyy")

        ' RowIndex and the loop counter i are Short, so every row number used here must stay
        ' within the range of Short.
        Dim RowIndex As Short
        Dim MaxRow As Long

        RowIndex = 6
        ' MaxRow is the last data row. For example, with 3 cost centres the data fills rows 7 to
        ' 9, MaxRow = 9, and the totals go in row MaxRow + 2 = 11. The formats and widths below
        ' run from the header row down to that totals row.
        MaxRow = dtFinal.Rows.Count + RowIndex

        sheet.Range("A" & RowIndex & ":A" & RowIndex).Value = "C.Custo"
        sheet.Range("B" & RowIndex & ":B" & RowIndex).Value = "Nome Centro Custo"
        sheet.Range("C" & RowIndex & ":C" & RowIndex).Value = "Jan"
        sheet.Range("D" & RowIndex & ":D" & RowIndex).Value = "Fev"
        sheet.Range("E" & RowIndex & ":E" & RowIndex).Value = "Mar"
        sheet.Range("F" & RowIndex & ":F" & RowIndex).Value = "Abr"
        sheet.Range("G" & RowIndex & ":G" & RowIndex).Value = "Mai"
        sheet.Range("H" & RowIndex & ":H" & RowIndex).Value = "Jun"
        sheet.Range("I" & RowIndex & ":I" & RowIndex).Value = "Jul"
        sheet.Range("J" & RowIndex & ":J" & RowIndex).Value = "Ago"
        sheet.Range("K" & RowIndex & ":K" & RowIndex).Value = "Set"
        sheet.Range("L" & RowIndex & ":L" & RowIndex).Value = "Out"
        sheet.Range("M" & RowIndex & ":M" & RowIndex).Value = "Nov"
        sheet.Range("N" & RowIndex & ":N" & RowIndex).Value = "Dez"
        sheet.Range("O" & RowIndex & ":O" & RowIndex).Value = "Total"


        '#######################################################################

        sheet.Range("A" & RowIndex & ":A" & MaxRow + 2).NumberFormat = "@"

        With sheet.Range("A" & RowIndex & ":A" & MaxRow + 2)
            .ColumnWidth = 11
        End With

        sheet.Range("B" & RowIndex & ":B" & MaxRow + 2).NumberFormat = "@"

        With sheet.Range("B" & RowIndex & ":B" & MaxRow + 2)
            .ColumnWidth = 45
        End With

        '#######################################################################

        sheet.Range("C" & RowIndex & ":C" & MaxRow + 2).NumberFormat = "### ### ##0.00;-### ### ##0.00;;@"

        ' Columns C to O all get the pattern set just above: amounts with space-separated digit
        ' groups, an explicit minus for negatives, an empty zero section so zeros show blank, and
        ' @ so text is shown as entered.
        With sheet.Range("C" & RowIndex & ":C" & MaxRow + 2)
            .ColumnWidth = 14
        End With

        sheet.Range("D" & RowIndex & ":D" & MaxRow + 2).NumberFormat = "### ### ##0.00;-### ### ##0.00;;@"

        With sheet.Range("D" & RowIndex & ":D" & MaxRow + 2)
            .ColumnWidth = 14
        End With
        sheet.Range("E" & RowIndex & ":E" & MaxRow + 2).NumberFormat = "### ### ##0.00;-### ### ##0.00;;@"

        With sheet.Range("E" & RowIndex & ":E" & MaxRow + 2)
            .ColumnWidth = 14
        End With
        sheet.Range("F" & RowIndex & ":F" & MaxRow + 2).NumberFormat = "### ### ##0.00;-### ### ##0.00;;@"

        With sheet.Range("F" & RowIndex & ":F" & MaxRow + 2)
            .ColumnWidth = 14
        End With
        sheet.Range("G" & RowIndex & ":G" & MaxRow + 2).NumberFormat = "### ### ##0.00;-### ### ##0.00;;@"

        With sheet.Range("G" & RowIndex & ":G" & MaxRow + 2)
            .ColumnWidth = 14
        End With
        sheet.Range("H" & RowIndex & ":H" & MaxRow + 2).NumberFormat = "### ### ##0.00;-### ### ##0.00;;@"

        With sheet.Range("H" & RowIndex & ":H" & MaxRow + 2)
            .ColumnWidth = 14
        End With
        sheet.Range("I" & RowIndex & ":I" & MaxRow + 2).NumberFormat = "### ### ##0.00;-### ### ##0.00;;@"

        With sheet.Range("I" & RowIndex & ":I" & MaxRow + 2)
            .ColumnWidth = 14
        End With
        sheet.Range("J" & RowIndex & ":J" & MaxRow + 2).NumberFormat = "### ### ##0.00;-### ### ##0.00;;@"

        With sheet.Range("J" & RowIndex & ":J" & MaxRow + 2)
            .ColumnWidth = 14
        End With
        sheet.Range("K" & RowIndex & ":K" & MaxRow + 2).NumberFormat = "### ### ##0.00;-### ### ##0.00;;@"

        With sheet.Range("K" & RowIndex & ":K" & MaxRow + 2)
            .ColumnWidth = 14
        End With

        sheet.Range("L" & RowIndex & ":L" & MaxRow + 2).NumberFormat = "### ### ##0.00;-### ### ##0.00;;@"

        With sheet.Range("L" & RowIndex & ":L" & MaxRow + 2)
            .ColumnWidth = 14
        End With

        sheet.Range("M" & RowIndex & ":M" & MaxRow + 2).NumberFormat = "### ### ##0.00;-### ### ##0.00;;@"

        With sheet.Range("M" & RowIndex & ":M" & MaxRow + 2)
            .ColumnWidth = 14
        End With

        sheet.Range("N" & RowIndex & ":N" & MaxRow + 2).NumberFormat = "### ### ##0.00;-### ### ##0.00;;@"

        With sheet.Range("N" & RowIndex & ":N" & MaxRow + 2)
            .ColumnWidth = 14
        End With

        sheet.Range("O" & RowIndex & ":O" & MaxRow + 2).NumberFormat = "### ### ##0.00;-### ### ##0.00;;@"

        With sheet.Range("O" & RowIndex & ":O" & MaxRow + 2)
            .ColumnWidth = 14
        End With

        '#######################################################################
        sheet.ImportDataTable(dtFinal, False, RowIndex + 1, 1)

        ' ImportDataTable above writes dtFinal without its column names, starting at row 7, column
        ' 1, so the column order of dtFinal must match the headers written in row 6.
        sheet.Range("A" & RowIndex & ":O" & RowIndex).HorizontalAlignment = ExcelHAlign.HAlignCenter

        With sheet.Range("A" & RowIndex & ":O" & RowIndex)
            .EntireRow.CellStyle.Font.Bold = True
        End With

        '#######################################################################
        Dim i As Short
        Dim sCelulaInicio As String
        Dim sCelulaFim As String
        ' Column O of each data row gets a SUM of C to N, so the exported total is recomputed by
        ' Excel rather than taken from the Tot column of dtFinal.
        For i = RowIndex + 1 To MaxRow
            sCelulaInicio = "C" & i
            sCelulaFim = "N" & i
            sheet.Range("O" & i).Formula = "=SUM(" & sCelulaInicio & ":" & sCelulaFim & ")"
        Next
        ' 67 to 79 are the character codes of C to O, so this writes a total for each of the
        ' thirteen amount columns into row MaxRow + 2, summing rows 7 to MaxRow. For example, with
        ' MaxRow 9, cell C11 gets =SUM(C7:C9).
        For i = 67 To 79

            sCelulaInicio = Chr(i) & RowIndex + 1
            sCelulaFim = Chr(i) & MaxRow
            sheet.Range(Chr(i) & (MaxRow + 2)).Formula = "=SUM(" & sCelulaInicio & ":" & sCelulaFim & ")"
        Next

        ' The Totais label goes in column B, the description column of the totals row.
        sheet.Range("B" & (MaxRow + 2) & ":B" & (MaxRow + 2)).Value = "Totais"

        With sheet.Range("A" & (MaxRow + 2) & ":O" & (MaxRow + 2))
            .EntireRow.CellStyle.Font.Bold = True
        End With

        'Salvando a pasta de trabalho e liberando os recursos
        Workbook1.SaveAs(sFicheiroExcel)
        ' The filled workbook has been saved over the file created at the start, and the engine is
        ' then disposed to release its resources.
        Workbook1.Close()
        excelEngine.Dispose()


    End Sub

    Private Sub Grid_TableControlCurrentCellControlDoubleClick(ByVal sender As Object, ByVal e As GridTableControlControlEventArgs) Handles Grid.TableControlCurrentCellControlDoubleClick

    End Sub

    ''' <summary>
    ''' Opens FrmMapaDetalhe for the double-clicked cell, passing the month, the cost centre and the
    ''' year. Grid columns 3 to 14 map to months 1 to 12 (e.g. column 5 gives iMes 3, March), and
    ''' any other column gives 0. Rows 2 to count + 1 are treated as record rows and take CCusto
    ''' from the current record; other rows, or no current record, pass the fixed text "$$%$%%"
    ''' instead of a cost centre.
    ''' </summary>
    Private Sub Grid_TableControlCellDoubleClick(ByVal sender As Object, ByVal e As GridTableControlCellClickEventArgs) Handles Grid.TableControlCellDoubleClick
        Dim rec As Syncfusion.Grouping.Record = e.TableControl.Table.CurrentRecord
        Dim Coluna As Short = e.Inner.ColIndex
        Dim Linha As Short = e.Inner.RowIndex
        Dim mNumRows As Short = dtFinal.Rows.Count


        Dim iMes As Short
        Dim sCusto As String
        If Not rec Is Nothing Then
            If Coluna >= 3 And Coluna <= 14 Then
                iMes = Coluna - 2
            Else
                iMes = 0
            End If
            If Linha > 1 And Linha <= mNumRows + 1 Then
                sCusto = rec.GetValue("CCusto").ToString
            Else
                sCusto = "$$%$%%"
            End If
        Else
            iMes = 0
            sCusto = "$$%$%%"

        End If


        Dim frmMBA As FrmMapaDetalhe
        frmMBA = New FrmMapaDetalhe
        frmMBA.inMes = iMes
        frmMBA.inCusto = sCusto
        frmMBA.inAno = Tb_Ano.Text

        ' ShowDialog blocks until the detail form is closed.
        frmMBA.ShowDialog()


        frmMBA = Nothing

    End Sub

    ''' <summary>
    ''' Prints the grid as shown, landscape with narrow margins and columns scaled to fit the page,
    ''' with a header and footer drawn by the two handlers attached here. iModo 1 opens a maximised
    ''' preview; any other value shows the printer dialog and prints only when it is confirmed with
    ''' OK. A new print document is built on each call, so the handlers are attached once per
    ''' document.
    ''' </summary>
    Public Sub Print_MBA(ByVal iModo As Integer)

        Dim pd As GridPrintDocumentAdv = New GridPrintDocumentAdv(Me.Grid.TableControl)
        pd.DefaultPageSettings.Margins = New System.Drawing.Printing.Margins(10, 10, 25, 25)
        pd.HeaderHeight = 50
        pd.FooterHeight = 30
        pd.DefaultPageSettings.Landscape = True
        pd.ScaleColumnsToFitPage = True
        pd.PagesToFit = 1
        AddHandler pd.DrawGridPrintHeader, AddressOf Pd_DrawGridPrintHeader
        AddHandler pd.DrawGridPrintFooter, AddressOf Pd_DrawGridPrintFooter


        If iModo = 1 Then
            Dim ppd As PrintPreviewDialog = New PrintPreviewDialog

            ppd.Document = pd
            ppd.UseAntiAlias = True
            ppd.WindowState = FormWindowState.Maximized
            ppd.ShowDialog()
        Else
            Dim pdl As PrintDialog = New PrintDialog
            pdl.Document = pd

            If pdl.ShowDialog = Windows.Forms.DialogResult.OK Then
                pd.Print()
            End If


        End If

    End Sub

    ''' <summary>
    ''' Screen button: opens the print preview (mode 1).
    ''' </summary>
    Private Sub Bt_Ecra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Ecra.Click
        Print_MBA(1)
    End Sub

    ''' <summary>
    ''' Draws the report title and the year from Tb_Ano, centred at the top of the header area and
    ''' offset 10 pixels right and down; the font, format and brush are disposed after use.
    ''' </summary>
    Private Sub Pd_DrawGridPrintHeader(ByVal sender As Object, ByVal e As GridPrintHeaderFooterTemplateArgs)
        Dim rect As Rectangle = e.DrawRectangle
        Dim col As Color = Color.Black
        Dim br As New SolidBrush(col)
        Dim printFont As New Font("Arial", 14, FontStyle.Bold)


        Dim sf As StringFormat = New StringFormat()
        Dim str As String = ""


        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Near

        str = "Mapa Anual de Custos " & vbCrLf & vbCrLf & "Ano - " & Tb_Ano.Text & vbCrLf
        e.Graphics.DrawString(str, printFont, br, New RectangleF(rect.Location.X + 10, rect.Location.Y + 10, e.DrawRectangle.Width, e.DrawRectangle.Height), sf)


        printFont.Dispose()
        sf.Dispose()
        br.Dispose()
    End Sub

    ''' <summary>
    ''' Draws 'Pág. n de m' at the centre of the footer, and the current date and time at its bottom
    ''' right, anchored 100 pixels in from the right edge and 20 up from the bottom with far
    ''' alignment.
    ''' </summary>
    Private Sub Pd_DrawGridPrintFooter(ByVal sender As Object, ByVal e As GridPrintHeaderFooterTemplateArgs)
        Dim rect As Rectangle = e.DrawRectangle


        Dim sf As StringFormat = New StringFormat()
        sf.LineAlignment = StringAlignment.Center
        sf.Alignment = StringAlignment.Center
        Dim printFont As New Font("Arial", 8)
        Dim br As New SolidBrush(Color.Black)
        e.Graphics.DrawString(String.Format("Pág. {0} de {1}", e.PageNumber, e.PageCount), printFont, br, GridUtil.CenterPoint(rect), sf)

        sf.LineAlignment = StringAlignment.Far
        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString(String.Format("Data: {0}", DateTime.Now), printFont, br, New Point(rect.Right - 100, rect.Bottom - 20), sf)

        sf.Dispose()
        printFont.Dispose()
        br.Dispose()
    End Sub

    ''' <summary>
    ''' Print button: any mode other than 1 goes through the printer dialog.
    ''' </summary>
    Private Sub bt_Imp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Imp.Click
        Print_MBA(2)
    End Sub
#End Region

End Class
