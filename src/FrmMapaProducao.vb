' Builds a production report for a date range and a set of filters, shows it in a grouping grid,
' and can preview it, print it or export it to an Excel workbook. On load the form reads the
' connection settings from an .isi file under the PUBLIC folder and stores them in the shared
' session. The refresh button picks one of two paths: open orders, optionally only pending ones,
' or finished guides. Each path first reads a document-type filter from the same .isi file into a
' field, then queries through oDados and copies the rows into DtDocs. ActGrelha and
' ActGrelhaCampos then bind DtDocs to the grid and enable the output buttons.
Imports Geral
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.GridHelperClasses
Imports System.ComponentModel
Imports Syncfusion.XlsIO
Imports System.IO
Imports Syncfusion.Drawing
Imports Syncfusion.GroupingGridExcelConverter

Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Grouping

''' <summary>
''' Form state is kept in the fields below and shared between the event handlers, so the order of
''' calls matters: the filter fields must be filled before any Processar routine runs.
''' </summary>
Public Class FrmMapaProducao
    ''' <summary>
    ''' Holds the application's product name, set in Load before LigaBD, which needs it to build the
    ''' .isi path.
    ''' </summary>
    Dim sFicheiroisi As String
    Dim sPercurso As String
    Dim myQueroSair As Boolean = False
    ''' <summary>
    ''' Set by key presses and pick-list selections, and cleared when a query returns nothing.
    ''' </summary>
    Dim bValidar As Boolean = False
    ''' <summary>
    ''' Single data-access object reused by every query this form runs.
    ''' </summary>
    Dim oDados As Cl_Dados = New Cl_Dados
    ''' <summary>
    ''' SQL fragment beginning with " and (", built by LerParametros and passed to LerProducao.
    ''' </summary>
    Dim sWhereOrdens As String
    ''' <summary>
    ''' SQL fragment built by LerParametros_Terminadas and passed to LerGuias.
    ''' </summary>
    Dim sWhere_Terminadas As String
    ''' <summary>
    ''' Rebuilt by CriaDataTable_Docs on every refresh and then bound to the grid, so it only holds
    ''' the rows of the latest query.
    ''' </summary>
    Dim DtDocs As DataTable = New DataTable 'Table de Guias

    ''' <summary>
    ''' The order of these steps matters: sFicheiroisi must be set before LigaBD, because LigaBD
    ''' uses it to name the configuration file.
    ''' </summary>
    Private Sub FrmMapaProducao_Load(sender As Object, e As EventArgs) Handles Me.Load
        sFicheiroisi = Application.ProductName
        LigaBD()
        ' Integer division centres the form, e.g. a working area 1080 high and a form 600 high
        ' give Top = 540 - 300 = 240.
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        bValidar = False
        Label6.Text = "Versão: " + My.Application.Info.Version.ToString()
        ' Puts the filters back to their defaults and hides the grid until a query is run.
        Limpar()
        dtp_PrData.Select()
    End Sub

    ''' <summary>
    ''' Resets every filter, hides the grid and disables the three output buttons, so nothing can be
    ''' printed or exported until a query returns rows.
    ''' </summary>
    Sub Limpar()
        dtp_PrData.Value = Now
        dtp_UltData.Value = Now
        ' "0" and "zzz" are passed as the lower and upper code bounds for clients and salesmen
        ' when the user leaves them unchanged.
        Tb_Cl_Ini.Text = "0"
        Tb_Cl_Fim.Text = "zzz"
        Tb_Ven_Ini.Text = "0"
        Tb_Ven_Fim.Text = "zzz"
        Tb_Marca.Text = ""
        Tb_Modelo.Text = ""
        Tb_Matricula.Text = ""
        Tb_Tamanho.Text = ""
        Tb_RefJan.Text = ""
        Tb_Cor.Text = ""
        Tb_Decap.Text = ""
        ' Both mode boxes are cleared, so a refresh after a reset takes the open-orders path
        ' without the pending filter.
        Cb_Pendentes.Checked = False
        Grid.Visible = False
        Bt_Excel.Enabled = False
        bt_Imp.Enabled = False
        Bt_Ecra.Enabled = False
        Cb_Terminadas.Checked = False
    End Sub

    ''' <summary>
    ''' Makes sure the configuration file exists and is complete, asking for the connection details
    ''' when needed, then stores the resulting connection data in mySession. The program exits if
    ''' the user does not supply the details.
    ''' </summary>
    Private Sub LigaBD()
        Dim Configuracao As String = String.Empty

        ' Lets the form see key presses before the focused control, which FrmMapaProducao_KeyDown
        ' relies on to turn Enter and Escape into focus moves.
        Me.KeyPreview = True

        Dim Base As Geral.Base = New Geral.Base
        'Verifica a existência do parametros para ligar à base de dados
        Base.Directoria_Criar(Environment.GetEnvironmentVariable("PUBLIC") + "\LORVENO")
        Base = Nothing

        ' For example, a product named "MapaProducao" gives "<PUBLIC>\LORVENO\MapaProducao.isi".
        Configuracao = Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO\" & sFicheiroisi & ".isi"

        mySession = New cl_sessao With {.FicheiroIni = Configuracao}

        Dim ConnectionString As String = String.Empty
        Dim Servidor As String = String.Empty
        Dim Sqluser As String = String.Empty
        Dim Sqlpassword As String = String.Empty
        Dim NomeBaseDados As String = String.Empty

        Dim oIniFile As Geral.ini = New Geral.ini With {.FicheiroIni = Configuracao}

        ' Se o ficheiro não existir abre o criar ligação
        If IO.File.Exists(mySession.FicheiroIni.ToString()) = False Then
            Base = New Geral.Base

            If Not Base.Ligacaodados_Criar(mySession.FicheiroIni.ToString()) Then
                Base = Nothing
                End
            End If
        Else
            ' Se faltar um item do ficheiro de ligação abre o fciheiro
            If oIniFile.Ler("SQL", "Servidor", False) = "" Or oIniFile.Ler("Sql", "Username", False) = "" Or oIniFile.Ler("Sql", "Password", False) = "" Or oIniFile.Ler("Sql", "Empresa", False) = "" Then
                Base = New Geral.Base

                If Not Base.Ligacaodados_Criar(mySession.FicheiroIni.ToString()) Then
                    Base = Nothing
                    End
                End If
            End If
        End If

        Base = New Geral.Base

        ' Only when this returns True are the values left in the local variables copied into the
        ' shared mySession; on False the session keeps just the .isi path set above.
        If Base.LigacaoBaseDados(ConnectionString, Servidor, Sqluser, Sqlpassword, NomeBaseDados, mySession.FicheiroIni.ToString()) Then
            With mySession
                .ConnectionString = ConnectionString
                .Servidor = Servidor.ToString()
                .SqlUser = Sqluser.ToString()
                .SqlPassword = Sqlpassword.ToString()
                .NomeBaseDados = NomeBaseDados
                .FicheiroIni = Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO\" & sFicheiroisi & ".isi"
            End With
        End If

        Base = Nothing

        Dim Sistema As Geral.Sistema = New Geral.Sistema

        Sistema = Nothing
        Base = Nothing
    End Sub

    ''' <summary>
    ''' Turns Enter into Tab and Escape into Shift+Tab, so the user can walk forwards and backwards
    ''' through the fields from the keyboard.
    ''' </summary>
    Private Sub FrmMapaProducao_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' Every key press sets bValidar; only Escape clears it again below.
        bValidar = True
        If e.KeyData = Keys.Enter Then
            ' Suppressing the key stops the focused control from also acting on Enter, so only the
            ' Tab sent on the next line moves the focus.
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

    Private Sub Bt_sair_Click(sender As Object, e As EventArgs) Handles Bt_sair.Click
        myQueroSair = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets e.Cancel to False, so closing is never blocked here, whichever way the close was
    ''' started.
    ''' </summary>
    Private Sub FrmMapaProducao_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        myQueroSair = True
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Clears the filters and the grid without closing, and returns the focus to the first date.
    ''' </summary>
    Private Sub btCancGerar_Click(sender As Object, e As EventArgs) Handles btCancGerar.Click
        myQueroSair = True
        Limpar()
        dtp_PrData.Select()
    End Sub

#Region "Imprimir/ecran"

    ''' <summary>
    ''' iModo 1 opens a maximised print preview; any other value shows the printer dialog and prints
    ''' only when the user confirms with OK. Both modes print the grid in landscape, one page wide,
    ''' with the header and footer drawn by the two handlers below.
    ''' </summary>
    Sub Print_MBA(iModo As Integer)
        ' Turns off the grid frame for the printout.
        Grid.TableModel.Properties.PrintFrame = False
        Dim pd As GridPrintDocumentAdv
        pd = New GridPrintDocumentAdv(Grid.TableControl)
        With pd
            ' Margins are left, right, top and bottom in hundredths of an inch, so the sides get
            ' 0.1 inch and the top and bottom 0.25 inch.
            .DefaultPageSettings.Margins = New Printing.Margins(10, 10, 25, 25)
            .HeaderHeight = 50
            .FooterHeight = 50
            .DefaultPageSettings.Landscape = True
            ' Together with PagesToFit = 1, this scales all columns into a single page width,
            ' however many columns are visible.
            .ScaleColumnsToFitPage = True
            .PagesToFit = 1

            ' The handlers are attached to a new document on every call, so each print or preview
            ' draws the title for the filters in effect at that moment.
            AddHandler .DrawGridPrintHeader, AddressOf Pd_DrawGridPrintHeader
            AddHandler .DrawGridPrintFooter, AddressOf Pd_DrawGridPrintFooter

            If iModo = 1 Then ' Ecra
                Dim dialog As PrintPreviewDialog = New PrintPreviewDialog
                dialog.Document = pd
                dialog.UseAntiAlias = True
                dialog.WindowState = FormWindowState.Maximized
                dialog.ShowDialog()
            Else ' Impressora
                Dim dialog As PrintDialog = New PrintDialog
                dialog.Document = pd
                If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                    .Print()
                End If
            End If
        End With
    End Sub
    Private Sub Bt_Ecra_Click(sender As Object, e As EventArgs) Handles Bt_Ecra.Click
        Print_MBA(1)
    End Sub
    ''' <summary>
    ''' Draws the report title centred at the top of each page, with the date range in dd-MM-yyyy
    ''' form. The finished-guides box takes precedence: when it is checked the title says
    ''' "Terminadas" even if the pending box were also checked.
    ''' </summary>
    Private Sub Pd_DrawGridPrintHeader(ByVal sender As Object, ByVal e As GridPrintHeaderFooterTemplateArgs)
        Dim rect As Rectangle = e.DrawRectangle
        Dim corTexto As Color = System.Drawing.Color.Black
        Dim myBrush As New SolidBrush(corTexto)
        Dim myFont As New Font("Arial", 14, FontStyle.Bold)
        Dim sf As New StringFormat
        Dim Titulo As String = ""
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Near
        If Cb_Terminadas.Checked = False Then
            If Cb_Pendentes.Checked = True Then
                Titulo = "Mapa Produção (Pendentes) de " & Format(dtp_PrData.Value, "dd-MM-yyyy") & " a " & Format(dtp_UltData.Value, "dd-MM-yyyy") & vbCrLf
            Else
                Titulo = "Mapa Produção de " & Format(dtp_PrData.Value, "dd-MM-yyyy") & " a " & Format(dtp_UltData.Value, "dd-MM-yyyy") & vbCrLf
            End If
        Else
            Titulo = "Mapa Produção (Terminadas) de " & Format(dtp_PrData.Value, "dd-MM-yyyy") & " a " & Format(dtp_UltData.Value, "dd-MM-yyyy") & vbCrLf
        End If
        ' The rectangle is shifted 10 units right and down from the header area but keeps the full
        ' width, so the centred text sits slightly right of the exact centre.
        e.Graphics.DrawString(Titulo, myFont, myBrush, New RectangleF(rect.Location.X + 10, rect.Location.Y + 10, e.DrawRectangle.Width, e.DrawRectangle.Height), sf)
        myFont.Dispose()
        sf.Dispose()
        myBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Draws "Pág. n de m" in the middle of the footer and the current date and time near its
    ''' bottom-right corner.
    ''' </summary>
    Private Sub Pd_DrawGridPrintFooter(ByVal sender As Object, ByVal e As GridPrintHeaderFooterTemplateArgs)
        Dim rect As Rectangle = e.DrawRectangle

        Dim sf As System.Drawing.StringFormat = New StringFormat

        sf.LineAlignment = StringAlignment.Center
        sf.Alignment = StringAlignment.Center

        Dim font As Font = New System.Drawing.Font("Arial", 8)
        Dim brush As SolidBrush = New SolidBrush(Color.Black)

        e.Graphics.DrawString(String.Format("Pág. {0} de {1}", e.PageNumber, e.PageCount), font, brush, GridUtil.CenterPoint(rect), sf)

        ' Far alignment on both axes anchors the text's bottom-right corner at the point given
        ' below, 100 units in from the right and 20 up from the bottom.
        sf.LineAlignment = StringAlignment.Far
        sf.Alignment = StringAlignment.Far

        e.Graphics.DrawString(String.Format("Data: {0}", DateTime.Now), font, brush, New Point(rect.Right - 100, rect.Bottom - 20), sf)

        sf.Dispose()
        font.Dispose()
        brush.Dispose()
    End Sub

    Private Sub bt_Imp_Click(sender As Object, e As EventArgs) Handles bt_Imp.Click
        Print_MBA(2)
    End Sub

    ''' <summary>
    ''' Asks for a target file, exports the grid with its summary row through the grouping-grid
    ''' converter, and then reopens the file with XlsIO to add a title. Finally it saves and
    ''' launches the file. Any exception raised during export or post-processing is shown in a
    ''' message box instead of being raised.
    ''' </summary>
    Private Sub Bt_Excel_Click(sender As Object, e As EventArgs) Handles Bt_Excel.Click
        Dim FicheiroExcel As String = OpenFile_Excel()
        ' The extension is only examined when the file name holds exactly one dot. Any other name
        ' gets .xlsx appended.
        Dim aParte() As String = Split(IO.Path.GetFileName(FicheiroExcel), ".", , CompareMethod.Binary)

        ' When the dialog is cancelled, OpenFile_Excel returns Nothing, which VB compares as equal
        ' to "", so neither the extension step nor the export runs.
        If FicheiroExcel <> "" Then
            ' Examples: "mapa.xlsx" splits into two parts and is kept; "mapa" gives "mapa.xlsx";
            ' "mapa.csv" has two parts, but the extension is not XLS or XLSX, so it becomes
            ' "mapa.csv.xlsx".
            If UBound(aParte) = 1 Then
                ' UCase makes the check case-insensitive, so "Mapa.XLSX" and "mapa.xls" are both
                ' accepted as they are.
                If UCase(aParte(1)) = "XLS" Or UCase(aParte(1)) = "XLSX" Then
                Else
                    FicheiroExcel = FicheiroExcel & ".xlsx"
                End If
            Else
                FicheiroExcel = FicheiroExcel & ".xlsx"
            End If
        End If

        Dim converterControl As Syncfusion.GroupingGridExcelConverter.GridGroupingExcelConverterControl = New Syncfusion.GroupingGridExcelConverter.GridGroupingExcelConverterControl

        Try
            Dim excelOptions As Syncfusion.GroupingGridExcelConverter.ExcelExportingOptions = New Syncfusion.GroupingGridExcelConverter.ExcelExportingOptions

            If FicheiroExcel <> "" Then

                excelOptions.ExportGroupSummary = True
                'converte o grid para e exporta para um ficheiro excel
                converterControl.ExportToExcel(Grid, FicheiroExcel, excelOptions)

                Using excelEngine As ExcelEngine = New ExcelEngine

                    Dim application As IApplication = excelEngine.Excel
                    Dim workbook As IWorkbook = application.Workbooks.Open(FicheiroExcel, ExcelOpenType.Automatic)

                    Dim appWorksheet As IWorksheet = workbook.Worksheets(0)

                    ' Three inserts at row 1 push the exported grid down by three rows, leaving
                    ' rows 1 to 3 free; the title goes in row 2.
                    appWorksheet.InsertRow(1)
                    appWorksheet.InsertRow(1)
                    appWorksheet.InsertRow(1)

                    ' Same title rules as the print header, but the dates here use yyyy-MM-dd.
                    If Cb_Terminadas.Checked = False Then
                        If Cb_Pendentes.Checked = True Then
                            appWorksheet.Range("A2:A2").Value = "Mapa de Produção (Pendentes) de " & Format(dtp_PrData.Value, "yyyy-MM-dd") & " a " & Format(dtp_UltData.Value, "yyyy-MM-dd")
                        Else
                            appWorksheet.Range("A2:A2").Value = "Mapa de Produção de " & Format(dtp_PrData.Value, "yyyy-MM-dd") & " a " & Format(dtp_UltData.Value, "yyyy-MM-dd")
                        End If
                    Else
                        appWorksheet.Range("A2:A2").Value = "Mapa de Produção (Terminadas) de " & Format(dtp_PrData.Value, "yyyy-MM-dd") & " a " & Format(dtp_UltData.Value, "yyyy-MM-dd")
                    End If

                    ' The title cell is merged across columns A to Q and centred over that width.
                    appWorksheet.Range("A2:Q2").Merge()
                    appWorksheet.Range("A2:Q2").HorizontalAlignment = ExcelHAlign.HAlignCenter
                    ' Only A2:E2 is named, but the style is set on EntireRow, so the whole of row
                    ' 2 gets the 20-point bold font.
                    Dim Rng As IRange = appWorksheet.Range("A2:E2")
                    Rng.EntireRow.CellStyle.Font.Size = 20
                    Rng.EntireRow.CellStyle.Font.Bold = True

                    'Guardar
                    workbook.SaveAs(FicheiroExcel)

                    ' Starts the saved workbook with the program the system associates with its
                    ' extension.
                    System.Diagnostics.Process.Start(FicheiroExcel, 1)
                End Using


            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbCritical + vbOKOnly, "Mapas Análise")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the chosen path, or Nothing if the dialog is cancelled. CheckFileExists is False, so
    ''' the user may type the name of a file that does not exist yet.
    ''' </summary>
    Public Function OpenFile_Excel() As String
        Dim Ficheiro As OpenFileDialog = New OpenFileDialog
        With Ficheiro
            .AddExtension = True
            ' "*.xls*" lists both .xls and .xlsx files in the dialog.
            .Filter = "Excel |*.xls*"
            .Multiselect = False
            .Title = "Selecione um Ficheiro"
            .CheckFileExists = False
            .CheckPathExists = True
            .FileName = ""
        End With

        If Ficheiro.ShowDialog = Windows.Forms.DialogResult.OK Then
            Return Ficheiro.FileName
        Else
            Return Nothing
        End If
    End Function

#End Region

    ''' <summary>
    ''' Opens the client pick list. A non-empty answer is written into the start-client box and Tab
    ''' is sent to move on; an empty answer just puts the focus back in the box.
    ''' </summary>
    Private Sub Bt_Lista_Cl_Ini_Click(sender As Object, e As EventArgs) Handles Bt_Lista_Cl_Ini.Click
        Dim oLista As Cl_Listas = New Cl_Listas
        Dim sResposta As String = oLista.Clientes()
        ' String comparison with "" is True only for a non-empty answer; Nothing counts as ""
        ' here.
        If sResposta > "" Then
            Tb_Cl_Ini.Text = sResposta.ToString
            Tb_Cl_Ini.Select()
            SendKeys.Send("{TAB}")
        Else
            Tb_Cl_Ini.Select()
        End If
        oLista = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as the client lists, but the salesman pickers also set bValidar after a
    ''' selection.
    ''' </summary>
    Private Sub Bt_Lista_Vend_Ini_Click(sender As Object, e As EventArgs) Handles Bt_Lista_Vend_Ini.Click
        Dim oLista As Cl_Listas = New Cl_Listas
        Dim sResposta As String = oLista.Comerciais()
        If sResposta > "" Then
            Tb_Ven_Ini.Text = sResposta.ToString
            Tb_Ven_Ini.Select()
            bValidar = True
            SendKeys.Send("{TAB}")
        Else
            Tb_Ven_Ini.Select()
        End If
        oLista = Nothing
    End Sub

    Private Sub Bt_Lista_Vend_Fim_Click(sender As Object, e As EventArgs) Handles Bt_Lista_Vend_Fim.Click
        Dim oLista As Cl_Listas = New Cl_Listas
        Dim sResposta As String = oLista.Comerciais()
        If sResposta > "" Then
            Tb_Ven_Fim.Text = sResposta.ToString
            Tb_Ven_Fim.Select()
            bValidar = True
            SendKeys.Send("{TAB}")
        Else
            Tb_Ven_Fim.Select()
        End If
        oLista = Nothing
    End Sub

    Private Sub Bt_Lista_Cl_Fim_Click(sender As Object, e As EventArgs) Handles Bt_Lista_Cl_Fim.Click
        Dim oLista As Cl_Listas = New Cl_Listas
        Dim sResposta As String = oLista.Clientes()
        If sResposta > "" Then
            Tb_Cl_Fim.Text = sResposta.ToString
            Tb_Cl_Fim.Select()
            SendKeys.Send("{TAB}")
        Else
            Tb_Cl_Fim.Select()
        End If
        oLista = Nothing
    End Sub

    ''' <summary>
    ''' Each mode reads its own document-type filter from the .isi file before querying; the
    ''' Processar routines use the field that the matching LerParametros call has just filled.
    ''' </summary>
    Private Sub bt_Atual_Click(sender As Object, e As EventArgs) Handles bt_Atual.Click
        If Cb_Terminadas.Checked = False Then
            LerParametros()
            Processar_Novo()
        Else
            LerParametros_Terminadas()
            Processar_Terminadas()
        End If

    End Sub

    ''' <summary>
    ''' Runs the production query and binds its result straight to the grid, without the per-row
    ''' guide lookup that Processar_Novo adds.
    ''' </summary>
    Sub Processar()
        Dim dtGuias As DataTable
        Dim sDI As String = Format(dtp_PrData.Value, "yyyy-MM-dd")
        Dim sDP As String = Format(dtp_UltData.Value, "yyyy-MM-dd")
        Dim bPendentes As Boolean
        If Cb_Pendentes.Checked = True Then
            bPendentes = True
        Else
            bPendentes = False
        End If

        ' Every query routine in this form calls this on oDados before reading data.
        oDados.Atualiza_isi_GcLin()
        dtGuias = oDados.LerProducao(sDI, sDP, Tb_Cl_Ini.Text, Tb_Cl_Fim.Text, Tb_Ven_Ini.Text, Tb_Ven_Fim.Text, Tb_Marca.Text, Tb_Modelo.Text, Tb_Matricula.Text, Tb_Tamanho.Text, Tb_RefJan.Text, Tb_Cor.Text, Tb_Decap.Text, sWhereOrdens, bPendentes)

        ' With rows, the grid is styled, bound and shown and the output buttons are enabled; with
        ' none, the form is reset and the user is told nothing matched.
        If dtGuias.Rows.Count > 0 Then
            Grid.Visible = True
            ActGrelha(Grid, False, False, False)
            ActGrelhaCampos(dtGuias)
            btCancGerar.Visible = True
            Bt_Excel.Enabled = True
            Bt_Ecra.Enabled = True
            bt_Imp.Enabled = True
        Else

            bValidar = False
            Grid.Visible = False
            ' Limpar also puts the filters back to their defaults, so the user's criteria are lost
            ' after an empty result.
            Limpar()
            MsgBox("Não existe informação para as condições solicitadas!", vbInformation + vbOKOnly, "Mapas Análise")
            Bt_Excel.Enabled = False
            Bt_Ecra.Enabled = False
            bt_Imp.Enabled = False
            Tb_Marca.Select()
        End If
    End Sub

    ''' <summary>
    ''' Runs the production query, then looks up each row's guide through LerGuia_Novo, keyed by
    ''' parts of its Doc value. One DtDocs row is built per query row, whether or not a guide is
    ''' found, so the grid always has as many rows as the query returned. DataSaida comes from the
    ''' guide when there is one and is left empty otherwise.
    ''' </summary>
    Sub Processar_Novo()
        Dim dtGuias As DataTable
        Dim sDI As String = Format(dtp_PrData.Value, "yyyy-MM-dd")
        Dim sDP As String = Format(dtp_UltData.Value, "yyyy-MM-dd")
        Dim bPendentes As Boolean
        If Cb_Pendentes.Checked = True Then
            bPendentes = True
        Else
            bPendentes = False
        End If

        oDados.Atualiza_isi_GcLin()
        dtGuias = oDados.LerProducao(sDI, sDP, Tb_Cl_Ini.Text, Tb_Cl_Fim.Text, Tb_Ven_Ini.Text, Tb_Ven_Fim.Text, Tb_Marca.Text, Tb_Modelo.Text, Tb_Matricula.Text, Tb_Tamanho.Text, Tb_RefJan.Text, Tb_Cor.Text, Tb_Decap.Text, sWhereOrdens, bPendentes)

        If dtGuias.Rows.Count > 0 Then

            ' Starts a fresh DtDocs so rows from a previous refresh do not carry over.
            CriaDataTable_Docs()
            Dim DtGuia2 As DataTable
            Dim Data As DateTime
            Dim dLinha As DataRow
            Dim Guia() As String
            Dim i As Short
            For Each dr As DataRow In dtGuias.Rows
                ' Doc is split on "/" and the parts are passed with the second and third swapped,
                ' e.g. "A/B/C/D/E" becomes LerGuia_Novo("A", "C", "B", "D", "E"). The Doc value
                ' needs at least five parts, or the Guia(4) index fails.
                Guia = Split(dr.Item("Doc"), "/", , CompareMethod.Binary)
                DtGuia2 = oDados.LerGuia_Novo(Guia(0), Guia(2), Guia(1), Guia(3), Guia(4))
                ' When several guide rows come back, only the first row's Data is used as
                ' DataSaida.
                If DtGuia2.Rows.Count > 0 Then
                    i = i + 1
                    dLinha = DtDocs.NewRow()
                    Data = dr.Item("Data")
                    dLinha("Data") = Data.ToString("dd-MM-yyyy")
                    Data = DtGuia2.Rows(0).Item("Data")
                    dLinha("DataSaida") = Data.ToString("dd-MM-yyyy")
                Else
                    dLinha = DtDocs.NewRow()
                    Data = dr.Item("Data")
                    dLinha("Data") = Data.ToString("dd-MM-yyyy")
                    ' No guide found: the exit date stays empty (DBNull) and the row is still
                    ' added.
                    dLinha("DataSaida") = DBNull.Value

                End If
                ' The remaining columns are copied from the production row whichever branch ran,
                ' so both cases fill the same set of fields.
                dLinha("Doc") = dr.Item("Doc")
                dLinha("VNumDoc") = dr.Item("VNumDoc")
                dLinha("Cliente") = dr.Item("Cliente")
                dLinha("NomeCliente") = dr.Item("NomeCliente")
                dLinha("NumJantes") = dr.Item("NumJantes")
                dLinha("Valor") = dr.Item("Valor")
                dLinha("Marca") = dr.Item("Marca")
                dLinha("Tamanho") = dr.Item("Tamanho")
                dLinha("RefJante") = dr.Item("RefJante")
                dLinha("Cor") = dr.Item("Cor")
                dLinha("Decapagem") = dr.Item("Decapagem")
                dLinha("Modelo") = dr.Item("Modelo")
                dLinha("NoTampas") = dr.Item("NoTampas")
                dLinha("NumPneus") = dr.Item("NumPneus")
                dLinha("PneusNovos") = dr.Item("PneusNovos")
                dLinha("Vendedor") = dr.Item("Vendedor")
                dLinha("DataDoc") = dr.Item("DataDoc")
                DtDocs.Rows.Add(dLinha)
            Next

            Grid.Visible = True
            ActGrelha(Grid, False, False, False)
            ActGrelhaCampos(DtDocs)
            btCancGerar.Visible = True
            Bt_Excel.Enabled = True
            Bt_Ecra.Enabled = True
            bt_Imp.Enabled = True
        Else

            bValidar = False
            Grid.Visible = False
            Limpar()
            MsgBox("Não existe informação para as condições solicitadas!", vbInformation + vbOKOnly, "Mapas Análise")
            Bt_Excel.Enabled = False
            Bt_Ecra.Enabled = False
            bt_Imp.Enabled = False
            Tb_Marca.Select()
        End If
    End Sub

    ''' <summary>
    ''' Reads the finished guides in the date range and, for each one, looks up its originating
    ''' document through the OrDoc, OrSerie, OrAno, OrNum and OrLin columns. Unlike Processar_Novo,
    ''' a guide whose origin lookup returns no rows is left out. The result is sorted by DataDoc
    ''' before binding.
    ''' </summary>
    Sub Processar_Terminadas()
        Dim dtTerminadas As DataTable
        Dim sDI As String = Format(dtp_PrData.Value, "yyyy-MM-dd")
        Dim sDP As String = Format(dtp_UltData.Value, "yyyy-MM-dd")

        oDados.Atualiza_isi_GcLin()
        ' Only the date, client and salesman filters and the document-type fragment reach this
        ' query; the brand, model, plate, size, reference, colour and stripping boxes are not
        ' passed.
        dtTerminadas = oDados.LerGuias(sDI, sDP, Tb_Cl_Ini.Text, Tb_Cl_Fim.Text, Tb_Ven_Ini.Text, Tb_Ven_Fim.Text, sWhere_Terminadas)

        If dtTerminadas.Rows.Count > 0 Then

            CriaDataTable_Docs()
            Dim DtGuia As DataTable
            Dim Data As DateTime
            Dim dLinha As DataRow
            For Each dr As DataRow In dtTerminadas.Rows
                DtGuia = oDados.LerGuia(dr.Item("OrDoc"), dr.Item("OrSerie"), dr.Item("OrAno"), dr.Item("OrNum"), dr.Item("OrLin"))
                If DtGuia.Rows.Count > 0 Then
                    dLinha = DtDocs.NewRow()
                    ' Here the roles are reversed compared with Processar_Novo: Data comes from
                    ' the origin document and DataSaida from the finished guide.
                    Data = DtGuia.Rows(0).Item("Data")
                    dLinha("Data") = Data.ToString("dd-MM-yyyy")
                    Data = dr.Item("Data")
                    dLinha("DataSaida") = Data.ToString("dd-MM-yyyy")
                    dLinha("Doc") = DtGuia.Rows(0).Item("Doc")
                    dLinha("VNumDoc") = DtGuia.Rows(0).Item("VNumDoc")
                    dLinha("Cliente") = DtGuia.Rows(0).Item("Cliente")
                    dLinha("NomeCliente") = DtGuia.Rows(0).Item("NomeCliente")
                    dLinha("NumJantes") = DtGuia.Rows(0).Item("NumJantes")
                    dLinha("Valor") = DtGuia.Rows(0).Item("Valor")
                    dLinha("Marca") = DtGuia.Rows(0).Item("Marca")
                    dLinha("Tamanho") = DtGuia.Rows(0).Item("Tamanho")
                    dLinha("RefJante") = DtGuia.Rows(0).Item("RefJante")
                    dLinha("Cor") = DtGuia.Rows(0).Item("Cor")
                    dLinha("Decapagem") = DtGuia.Rows(0).Item("Decapagem")
                    dLinha("Modelo") = DtGuia.Rows(0).Item("Modelo")
                    dLinha("NoTampas") = DtGuia.Rows(0).Item("NoTampas")
                    dLinha("NumPneus") = DtGuia.Rows(0).Item("NumPneus")
                    dLinha("PneusNovos") = DtGuia.Rows(0).Item("PneusNovos")
                    dLinha("Vendedor") = DtGuia.Rows(0).Item("Vendedor")
                    ' DataDoc repeats the guide date; it stays hidden in the grid but is the sort
                    ' key below.
                    Data = dr.Item("Data")
                    dLinha("DataDoc") = Data.ToString("dd-MM-yyyy")
                    DtDocs.Rows.Add(dLinha)
                End If
            Next
            ' DataView.ToTable returns a new table in DataDoc order, e.g. guides dated 05-03 and
            ' 02-03 are listed 02-03 first. DtDocs itself keeps the order in which rows were
            ' added.
            Dim dv As DataView
            dv = New DataView(DtDocs)
            dv.Sort = "DataDoc ASC"
            Dim dtGuias As DataTable
            dtGuias = dv.ToTable
            Grid.Visible = True
            ActGrelha(Grid, False, False, False)
            ActGrelhaCampos(dtGuias)
            btCancGerar.Visible = True
            Bt_Excel.Enabled = True
            Bt_Ecra.Enabled = True
            bt_Imp.Enabled = True
        Else
            bValidar = False
            Grid.Visible = False
            Limpar()
            MsgBox("Não existe informação para as condições solicitadas!", vbInformation + vbOKOnly, "Mapas Análise")
            Bt_Excel.Enabled = False
            Bt_Ecra.Enabled = False
            bt_Imp.Enabled = False
            Tb_Marca.Select()
        End If
    End Sub
    ''' <summary>
    ''' Reads the comma-separated "Ordens" entry from the [Diversos] section of the .isi file and
    ''' turns it into sWhereOrdens. If the entry is missing, or holds only empty items, the filter
    ''' falls back to document type OR.
    ''' </summary>
    Sub LerParametros()
        Dim Str As String
        Dim Ficheiro As String = Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO\" & sFicheiroisi & ".isi"
        Dim oIni As Geral.ini = New Geral.ini With {.FicheiroIni = Ficheiro}

        Str = oIni.Ler("Diversos", "Ordens", False)
        Dim Sep() As String = Split(Str, ",", , CompareMethod.Binary)

        sWhereOrdens = ""
        Descodifica_Comum(Sep, sWhereOrdens)
        ' Example: the entry "AA,BB" gives " and (c.Tpdoc= 'AA'  OR c.Tpdoc= 'BB'  )".
        If sWhereOrdens > "" Then
            sWhereOrdens = " and (" + sWhereOrdens + " )"
        Else
            sWhereOrdens = " and (c.Tpdoc='OR')"
        End If
    End Sub

    ''' <summary>
    ''' Same as LerParametros, but reads the "GuiasTerminadas" entry into sWhere_Terminadas, with
    ''' the same OR fallback.
    ''' </summary>
    Sub LerParametros_Terminadas()
        Dim Str As String
        Dim Ficheiro As String = Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO\" & sFicheiroisi & ".isi"
        Dim oIni As Geral.ini = New Geral.ini With {.FicheiroIni = Ficheiro}

        Str = oIni.Ler("Diversos", "GuiasTerminadas", False)
        Dim Sep() As String = Split(Str, ",", , CompareMethod.Binary)

        sWhere_Terminadas = ""
        Descodifica_Comum(Sep, sWhere_Terminadas)
        If sWhere_Terminadas > "" Then
            sWhere_Terminadas = " and (" + sWhere_Terminadas + " )"
        Else
            sWhere_Terminadas = " and (c.Tpdoc='OR')"
        End If
    End Sub
    ''' <summary>
    ''' Appends one "c.Tpdoc= 'X' " test per non-empty item to sWhere, joined by " OR ". Empty items
    ''' from doubled or trailing commas are skipped, and the look-ahead means no dangling OR is
    ''' left, e.g. "AA,,BB," gives "c.Tpdoc= 'AA'  OR c.Tpdoc= 'BB' ".
    ''' </summary>
    Sub Descodifica_Comum(sTemp() As String, ByRef sWhere As String)
        Dim i, iUltimo As Short

        ' Split of an empty setting returns one empty element, so iUltimo is 0 and nothing is added.
        ' The caller then uses its default filter.
        iUltimo = UBound(sTemp)
        For i = 0 To iUltimo

            If sTemp(i) > "" Then
                ' Doubling single quotes keeps an item such as O'X inside its SQL string literal
                ' as 'O''X'.
                sWhere = sWhere + "c.Tpdoc= '" + sTemp(i).Replace("'", "''") + "' "
                ' The separator is added only if a later non-empty item exists, so the last test
                ' never ends with " OR ".
                If sTemp.Skip(i + 1).Any(Function(t) t > "") Then
                    sWhere = sWhere + " OR "
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Applies the shared grid look and permissions: Metro style, 20-pixel rows, sortable columns
    ''' and single-row selection. The flags control add, delete and edit; every call in this form
    ''' passes False for all three, so the report grid is read-only.
    ''' </summary>
    Sub ActGrelha(Grid As GridGroupingControl, ByVal bPodeAdicionar As Boolean, ByVal bPodeApagar As Boolean, ByVal bPodeEditar As Boolean)
        With Grid
            .GridVisualStyles = Syncfusion.Windows.Forms.GridVisualStyles.Metro

            .EnableAutoSize = True

            .Table.DefaultRecordRowHeight = 20
            .Table.DefaultColumnHeaderRowHeight = 20

            ' DisableCounters switches off the engine's counter optimisation for this grid.
            .AllowedOptimizations = EngineOptimizations.DisableCounters
            ' Enable sorting on  Columns
            .TableOptions.AllowSortColumns = True
            .TableOptions.ListBoxSelectionMode = SelectionMode.One
            .TableOptions.ListBoxSelectionColorOptions = GridListBoxSelectionColorOptions.ApplySelectionColor

            .TableDescriptor.AllowEdit = bPodeEditar
            .TableDescriptor.AllowNew = bPodeAdicionar
            .TableDescriptor.AllowRemove = bPodeApagar

            .TopLevelGroupOptions.ShowCaption = False
            .BorderStyle = BorderStyle.None
        End With
    End Sub

    ''' <summary>
    ''' Binds the table to the grid, adds a filter bar with every column filterable, and sets the
    ''' width, header, alignment and read-only flag of each column by name. It then builds a
    ''' "Totais" summary row. Every column named here must exist in the bound table, so a change to
    ''' the columns in CriaDataTable_Docs or the queries must be matched here.
    ''' </summary>
    Sub ActGrelhaCampos(dtTemp As DataTable)
        With Grid
            .DataSource = dtTemp
            .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend
            .TableModel.Options.AlphaBlendSelectionColor = Color.BlueViolet
            .TopLevelGroupOptions.ShowCaption = False

            ' A new dynamic filter is wired on each bind, so the filter bar works with the table
            ' just assigned.
            Dim dynamicfilter As GridDynamicFilter = New GridDynamicFilter()
            dynamicfilter.WireGrid(Grid)
            .TopLevelGroupOptions.ShowFilterBar = True

            For Each cls As GridColumnDescriptor In .TableDescriptor.Columns
                cls.AllowFilter = True
            Next

            .TableDescriptor.Columns("Data").Width = 75
            .TableDescriptor.Columns("Data").HeaderText = "Data"
            ' Dates are shown as day-month-year, with a cell button, and cannot be edited.
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.Format = "dd-MM-yyyy"
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.ShowButtons = GridShowButtons.Show
            .TableDescriptor.Columns("Data").ReadOnly = True

            .TableDescriptor.Columns("DataSaida").Width = 75
            .TableDescriptor.Columns("DataSaida").HeaderText = "Data Saída"
            .TableDescriptor.Columns("DataSaida").Appearance.AnyRecordFieldCell.Format = "dd-MM-yyyy"
            .TableDescriptor.Columns("DataSaida").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("DataSaida").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("DataSaida").Appearance.AnyRecordFieldCell.ShowButtons = GridShowButtons.Show
            .TableDescriptor.Columns("DataSaida").ReadOnly = True

            .TableDescriptor.Columns("Doc").Width = 125
            .TableDescriptor.Columns("Doc").HeaderText = "Doc"
            .TableDescriptor.Columns("Doc").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Doc").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Doc").ReadOnly = True

            .TableDescriptor.Columns("VNumDoc").Width = 125
            .TableDescriptor.Columns("VNumDoc").HeaderText = "V/Número"
            .TableDescriptor.Columns("VNumDoc").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("VNumDoc").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("VNumDoc").ReadOnly = True

            .TableDescriptor.Columns("Cliente").Width = 90
            .TableDescriptor.Columns("Cliente").HeaderText = "Cliente"
            .TableDescriptor.Columns("Cliente").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Cliente").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Cliente").ReadOnly = True

            .TableDescriptor.Columns("NomeCliente").Width = 235
            .TableDescriptor.Columns("NomeCliente").HeaderText = "Nome Cliente"
            .TableDescriptor.Columns("NomeCliente").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("NomeCliente").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("NomeCliente").ReadOnly = True

            .TableDescriptor.Columns("NumJantes").Width = 50
            .TableDescriptor.Columns("NumJantes").HeaderText = "Jantes"
            .TableDescriptor.Columns("NumJantes").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
            .TableDescriptor.Columns("NumJantes").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("NumJantes").ReadOnly = True

            .TableDescriptor.Columns("Valor").Width = 85
            .TableDescriptor.Columns("Valor").HeaderText = "Valor"
            .TableDescriptor.Columns("Valor").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
            .TableDescriptor.Columns("Valor").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' The spaces are literal digit-group separators, and the empty negative section with a
            ' ' ' third section shows a blank cell when the value is zero.
            .TableDescriptor.Columns("Valor").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"
            .TableDescriptor.Columns("Valor").ReadOnly = True

            .TableDescriptor.Columns("Marca").Width = 110
            .TableDescriptor.Columns("Marca").HeaderText = "Marca"
            .TableDescriptor.Columns("Marca").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Marca").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Marca").ReadOnly = True

            .TableDescriptor.Columns("Tamanho").Width = 40
            .TableDescriptor.Columns("Tamanho").HeaderText = "Tam."
            .TableDescriptor.Columns("Tamanho").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Tamanho").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Tamanho").ReadOnly = True

            .TableDescriptor.Columns("RefJante").Width = 105
            .TableDescriptor.Columns("RefJante").HeaderText = "Ref.Jantes"
            .TableDescriptor.Columns("RefJante").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("RefJante").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("RefJante").ReadOnly = True

            .TableDescriptor.Columns("Cor").Width = 100
            .TableDescriptor.Columns("Cor").HeaderText = "Cor"
            .TableDescriptor.Columns("Cor").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Cor").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Cor").ReadOnly = True

            .TableDescriptor.Columns("Decapagem").Width = 30
            .TableDescriptor.Columns("Decapagem").HeaderText = "Dec."
            .TableDescriptor.Columns("Decapagem").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Decapagem").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Decapagem").ReadOnly = True

            .TableDescriptor.Columns("Modelo").Width = 110
            .TableDescriptor.Columns("Modelo").HeaderText = "Modelo"
            .TableDescriptor.Columns("Modelo").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Modelo").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Modelo").ReadOnly = True

            .TableDescriptor.Columns("NoTampas").Width = 55
            .TableDescriptor.Columns("NoTampas").HeaderText = "Tampas"
            .TableDescriptor.Columns("NoTampas").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
            .TableDescriptor.Columns("NoTampas").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("NoTampas").ReadOnly = True

            .TableDescriptor.Columns("NumPneus").Width = 50
            .TableDescriptor.Columns("NumPneus").HeaderText = "Pneus"
            .TableDescriptor.Columns("NumPneus").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
            .TableDescriptor.Columns("NumPneus").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("NumPneus").ReadOnly = True

            ' Written "PNeusNovos", as in CriaDataTable_Docs and the summary below, although the
            ' row builders write "PneusNovos".
            .TableDescriptor.Columns("PNeusNovos").Width = 50
            .TableDescriptor.Columns("PNeusNovos").HeaderText = "Pn.Novos"
            .TableDescriptor.Columns("PNeusNovos").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
            .TableDescriptor.Columns("PNeusNovos").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("PNeusNovos").ReadOnly = True

            .TableDescriptor.Columns("Vendedor").Width = 40
            .TableDescriptor.Columns("Vendedor").HeaderText = "Vend."
            .TableDescriptor.Columns("Vendedor").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Vendedor").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Vendedor").ReadOnly = True


            .TableDescriptor.Columns("DataDoc").Width = 75
            .TableDescriptor.Columns("DataDoc").HeaderText = "DataDoc"
            .TableDescriptor.Columns("DataDoc").Appearance.AnyRecordFieldCell.Format = "dd-MM-yyyy"
            .TableDescriptor.Columns("DataDoc").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("DataDoc").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("DataDoc").Appearance.AnyRecordFieldCell.ShowButtons = GridShowButtons.Show
            ' DataDoc stays in the data source, so it can still be sorted or exported, but it is
            ' removed from the visible columns.
            .TableDescriptor.VisibleColumns.Remove("DataDoc")


            ' Cleared before the single "Totais" row is added, so each refresh shows one set of
            ' totals.
            .TableDescriptor.SummaryRows = Nothing

            ' Sums the Valor column with two decimals; the other summaries below sum whole counts
            ' and show a blank when the total is zero.
            Dim sumcValor As GridSummaryColumnDescriptor = New GridSummaryColumnDescriptor()
            sumcValor.DataMember = "Valor"
            sumcValor.Format = "{Sum:### ### ##0.00}"
            sumcValor.Name = "TotalV"
            ' DoubleAggregate gives the sum used by the {Sum:...} format placeholders.
            sumcValor.SummaryType = SummaryType.DoubleAggregate
            sumcValor.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Center

            Dim sumcTampas As GridSummaryColumnDescriptor = New GridSummaryColumnDescriptor()
            sumcTampas.DataMember = "NoTampas"
            sumcTampas.Format = "{Sum:### ### ##0;;' '}"
            sumcTampas.Name = "TotalTmp"
            sumcTampas.SummaryType = SummaryType.DoubleAggregate
            sumcTampas.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Center

            Dim sumcPneus As GridSummaryColumnDescriptor = New GridSummaryColumnDescriptor()
            sumcPneus.DataMember = "NumPneus"
            sumcPneus.Format = "{Sum:### ### ##0;;' '}"
            sumcPneus.Name = "TotalPneus"
            sumcPneus.SummaryType = SummaryType.DoubleAggregate
            sumcPneus.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Center

            Dim sumcJantes As GridSummaryColumnDescriptor = New GridSummaryColumnDescriptor()
            sumcJantes.DataMember = "NumJantes"
            sumcJantes.Format = "{Sum:### ### ##0;;' '}"
            sumcJantes.Name = "TotalJantes"
            sumcJantes.SummaryType = SummaryType.DoubleAggregate
            sumcJantes.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Center

            Dim sumcPNovos As GridSummaryColumnDescriptor = New GridSummaryColumnDescriptor()
            sumcPNovos.DataMember = "PNeusNovos"
            sumcPNovos.Format = "{Sum:### ### ##0;;' '}"
            sumcPNovos.Name = "TotalPNovos"
            sumcPNovos.SummaryType = SummaryType.DoubleAggregate
            sumcPNovos.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Center

            ' The row is created with the Valor summary, and the four count summaries are added to
            ' it, giving five totals in one row.
            Dim row As GridSummaryRowDescriptor = New GridSummaryRowDescriptor("row 1", "Totais", sumcValor)
            row.SummaryColumns.AddRange(New GridSummaryColumnDescriptor() {sumcTampas, sumcPneus, sumcJantes, sumcPNovos})
            ' Paints the totals row in a pale yellow so it stands out from the records.
            row.Appearance.AnySummaryCell.Interior = New BrushInfo(Color.FromArgb(255, 231, 162))

            .TableDescriptor.SummaryRows.Add(row)
        End With
    End Sub
    ''' <summary>
    ''' Creates a new, empty DtDocs with the nineteen columns that both row builders fill and
    ''' ActGrelhaCampos formats. The counts are Long, Valor is Decimal and the three dates are
    ''' DateTime.
    ''' </summary>
    Sub CriaDataTable_Docs()

        DtDocs = New DataTable()
        DtDocs.Columns.Add("Data", GetType(DateTime))
        DtDocs.Columns.Add("DataSaida", GetType(DateTime))
        DtDocs.Columns.Add("Doc", GetType(String))
        DtDocs.Columns.Add("VNumDoc", GetType(String))
        DtDocs.Columns.Add("Cliente", GetType(String))
        DtDocs.Columns.Add("NomeCliente", GetType(String))
        DtDocs.Columns.Add("NumJantes", GetType(Long))
        DtDocs.Columns.Add("Valor", GetType(Decimal))
        DtDocs.Columns.Add("Marca", GetType(String))
        DtDocs.Columns.Add("Tamanho", GetType(String))
        DtDocs.Columns.Add("RefJante", GetType(String))
        DtDocs.Columns.Add("Cor", GetType(String))
        DtDocs.Columns.Add("Decapagem", GetType(String))
        DtDocs.Columns.Add("Modelo", GetType(String))
        DtDocs.Columns.Add("NoTampas", GetType(Long))
        DtDocs.Columns.Add("NumPneus", GetType(Long))
        DtDocs.Columns.Add("PNeusNovos", GetType(Long))
        DtDocs.Columns.Add("Vendedor", GetType(String))
        DtDocs.Columns.Add("DataDoc", GetType(DateTime))

    End Sub

    ''' <summary>
    ''' The two mode boxes exclude each other: checking one clears the other, both on validation and
    ''' on change.
    ''' </summary>
    Private Sub Cb_Terminadas_Validating(sender As Object, e As CancelEventArgs) Handles Cb_Terminadas.Validating
        If Cb_Terminadas.Checked = True Then
            Cb_Pendentes.Checked = False

        End If
    End Sub

    Private Sub Cb_Pendentes_Validating(sender As Object, e As CancelEventArgs) Handles Cb_Pendentes.Validating
        If Cb_Pendentes.Checked = True Then
            Cb_Terminadas.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Clearing the other box fires its CheckedChanged, but that handler acts only when its box
    ''' becomes checked, so the two handlers do not call each other in a loop.
    ''' </summary>
    Private Sub Cb_Terminadas_CheckedChanged(sender As Object, e As EventArgs) Handles Cb_Terminadas.CheckedChanged
        If Cb_Terminadas.Checked = True Then
            Cb_Pendentes.Checked = False
        End If
    End Sub

    Private Sub Cb_Pendentes_CheckedChanged(sender As Object, e As EventArgs) Handles Cb_Pendentes.CheckedChanged
        If Cb_Pendentes.Checked = True Then
            Cb_Terminadas.Checked = False
        End If
    End Sub
End Class
