' Loads movement rows for the filter values held in the public fields and shows them read-only in
' a grouping grid, grouped by CentroCusto with a "Totais" sum of Valor. On load the form centres
' itself and calls Processa, which reads the rows through Cl_Dados into dtMov. If no rows come
' back it warns and closes. Otherwise ActGrelha applies general grid styling, then ActGrelhaCampos
' binds dtMov and lays out columns and summary. The buttons export the grid to an Excel workbook
' with a title added, or preview or print it with a title header and page/date footer.
Imports System.IO
Imports Syncfusion.GridHelperClasses
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.XlsIO
Imports Syncfusion.Drawing
Imports Syncfusion.Grouping
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.GroupingGridExcelConverter

Public Class FrmMapaDetalhe
    ''' <summary>
    ''' These filter values are passed unchanged, in the order inAno, inMes, inCusto, to
    ''' LerMovimentos. They must be assigned before the form loads, because Load calls Processa at
    ''' once.
    ''' </summary>
    Public inMes As Int16
    Public inCusto As String
    Public inAno As Int16
    Private oDados As New Cl_Dados
    ''' <summary>
    ''' Replaced on every Processa call and used as the grid's DataSource, so it must be filled
    ''' before ActGrelhaCampos runs.
    ''' </summary>
    Private dtMov As New DataTable


    Private Sub FrmMapaDetalhe_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' Integer division centres the form in the screen's working area. For example, a working
        ' height of 1040 and a form height of 600 give Top = 520 - 300 = 220.
        Me.Top = (My.Computer.Screen.WorkingArea.Height \ 2) - (Me.Height \ 2)
        Me.Left = (My.Computer.Screen.WorkingArea.Width \ 2) - (Me.Width \ 2)

        Me.Text = "Detalhe Movimentos"
        Me.KeyPreview = True
        Processa()
    End Sub
    Public Sub Processa()

        dtMov = oDados.LerMovimentos(inAno, inMes, inCusto)


        ' With zero rows, the grid is never bound or laid out and the form closes straight after
        ' the message.
        If dtMov.Rows.Count > 0 Then


            Grid.Visible = True
            ' All three flags are False and BrowseOnly is set below, so users cannot add, delete
            ' or edit rows.
            ActGrelha(Grid, False, False, False)
            ActGrelhaCampos()
        Else
            MsgBox("Não existe informação para as condições solicitadas!", MsgBoxStyle.Information, "Mapas Análise")
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Takes the grid as a parameter and touches no data, so it only sets look and behaviour and
    ''' can run before binding.
    ''' </summary>
    Public Sub ActGrelha(ByVal Grid As GridGroupingControl, ByVal bPodeAdicionar As Boolean, ByVal bPodeApagar As Boolean, ByVal bPodeEditar As Boolean)
    With Grid
            .GridVisualStyles = Syncfusion.Windows.Forms.GridVisualStyles.Office2016White
            .EnableAutoSize = True
            .Table.DefaultRecordRowHeight = 20
            .Table.DefaultColumnHeaderRowHeight = 20
            .AllowedOptimizations = EngineOptimizations.DisableCounters
            .TableOptions.AllowSortColumns = False
            .TableOptions.ListBoxSelectionMode = SelectionMode.One
            .TableOptions.ListBoxSelectionColorOptions = Syncfusion.Windows.Forms.Grid.Grouping.GridListBoxSelectionColorOptions.ApplySelectionColor
            .TableDescriptor.AllowEdit = bPodeEditar
            .TableDescriptor.AllowNew = bPodeAdicionar
            .TableDescriptor.AllowRemove = bPodeApagar
            .TopLevelGroupOptions.ShowCaption = False
            .BorderStyle = BorderStyle.None
            .BrowseOnly = True

    End With

    End Sub
    ''' <summary>
    ''' Binds dtMov and configures columns by name. CentroCusto, Data, IdDoc, Artigo, Descr and
    ''' Valor must match the columns returned by LerMovimentos.
    ''' </summary>
    Public Sub ActGrelhaCampos()
    With Grid
            .DataSource = dtMov

        .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend
        .TableModel.Options.AlphaBlendSelectionColor = Color.BlueViolet


        .TopLevelGroupOptions.ShowCaption = False


            ' Resetting GroupedColumns before adding CentroCusto leaves exactly one grouping
            ' level, even if this method runs again.
            .TableDescriptor.GroupedColumns = Nothing
        .TableDescriptor.GroupedColumns.Add("CentroCusto")
            With .TableDescriptor.Columns("CentroCusto")
                .Width = 90
                .HeaderText = "C.Custo"
                .Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
                .Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            End With
        ' The grouping column is configured first and then hidden from the record rows, since the
        ' grouping already carries its value.
        .TableDescriptor.VisibleColumns.Remove("CentroCusto")
        With .TableDescriptor.Columns("Data")
                .Width = 90
                .HeaderText = "Data"
                .Appearance.AnyRecordFieldCell.Format = "dd-MM-yyyy"
                .Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
                .Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
                .Appearance.AnyRecordFieldCell.ShowButtons = GridShowButtons.Show
            End With
            With .TableDescriptor.Columns("IdDoc")
                .Width = 120
                .HeaderText = "Id.Doc"
                .Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
                .Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            End With

            With .TableDescriptor.Columns("Artigo")
                .Width = 120
                .HeaderText = "Artigo"
                .Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
                .Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            End With


            With .TableDescriptor.Columns("Descr")
                .Width = 450
                .HeaderText = "Descritivo"
                .Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
                .Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            End With

        With .TableDescriptor.Columns("Valor")
            .Width = 115
            .HeaderText = "Valor"
            .Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
            .Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' The format has three sections. Positives and negatives use the first pattern with
            ' space digit grouping, and zero shows as a blank. For example, 1234567.8 shows as 1
            ' 234 567.80 (separator per culture), and 0 shows as empty.
            .Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"
        End With
        ' Opens every cost-centre group so all records are visible without clicking.
        .Table.ExpandAllGroups()

        ' Creating Summary Row Collection
        .TableDescriptor.SummaryRows = Nothing

        ' Sums Valor as doubles. The summary format has no zero section, so a zero total shows as
        ' 0.00 instead of blank.
        Dim summaryColumn As GridSummaryColumnDescriptor = New GridSummaryColumnDescriptor()
        summaryColumn.DataMember = "Valor"
        summaryColumn.Format = "{Sum:### ### ##0.00}"
        summaryColumn.Name = "Total"
        summaryColumn.SummaryType = SummaryType.DoubleAggregate
        summaryColumn.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Center

        Dim summaryRow1 As GridSummaryRowDescriptor = New GridSummaryRowDescriptor("row 1", "Totais", summaryColumn)
        summaryRow1.Appearance.AnySummaryCell.Interior = New BrushInfo(Color.FromArgb(255, 231, 162))
        ' SummaryRows was just reset, so only this one "Totais" row exists after each call.
        .TableDescriptor.SummaryRows.Add(summaryRow1)

    End With
    End Sub


    Private Sub Bt_sair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_sair.Click
        Me.Close()
    End Sub

    Private Sub FrmMapaDetalhe_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing is never cancelled here.
        e.Cancel = False
    End Sub

    Private Sub Bt_Excel_Click(sender As System.Object, e As System.EventArgs) Handles Bt_Excel.Click
        Dim sDestino As String
        sDestino = OpenFile_Excel()
        ' The file name is split on dots, and the extension is kept only when there are exactly
        ' two parts ending in xls or xlsx; otherwise .xlsx is appended. For example, "mapa"
        ' becomes "mapa.xlsx", "mapa.csv" becomes "mapa.csv.xlsx", and "a.b.xlsx" becomes
        ' "a.b.xlsx.xlsx".
        Dim aParte() As String = Split(Path.GetFileName(sDestino), ".")
        ' On cancel OpenFile_Excel returns Nothing, which VB compares equal to "", so both the
        ' extension fix and the export are skipped.
        If sDestino <> "" Then
            If UBound(aParte) = 1 Then
                If UCase(aParte(1)) = "XLS" Or UCase(aParte(1)) = "XLSX" Then
                Else
                    sDestino += ".xlsx"
                End If
            Else
                sDestino += ".xlsx"
            End If
        End If
        Dim oGridExcel As New GridGroupingExcelConverterControl
        Try
            Dim excelOptions As ExcelExportingOptions = New ExcelExportingOptions()
            If sDestino <> "" Then
                ' Includes the Totais summary rows in the exported sheet.
                excelOptions.ExportGroupSummary = True
                oGridExcel.ExportToExcel(Me.Grid, sDestino, excelOptions)
                Using oX = New ExcelEngine
                    Dim oExcel As Syncfusion.XlsIO.IApplication = oX.Excel
                    Dim MWB As IWorkbook = oExcel.Workbooks.Open(sDestino, ExcelOpenType.Automatic)
                    Dim MWS As IWorksheet = MWB.Worksheets(0)
                    ' Three inserts at row 1 shift the exported grid down three rows. This leaves
                    ' rows 1–3 free, and row 2 takes the title merged across A to E.
                    MWS.InsertRow(1)
                    MWS.InsertRow(1)
                    MWS.InsertRow(1)
                    MWS.Range("A2:A2").Value = "Mapa de Custos - Detalhe"
                    MWS.Range("A2:E2").Merge()
                    MWS.Range("A2:E2").HorizontalAlignment = ExcelHAlign.HAlignCenter
                    With MWS.Range("A2:E2")
                        ' Styling the entire row makes all of row 2 20-point bold, not just the
                        ' merged cells.
                        .EntireRow.CellStyle.Font.Size = 20
                        .EntireRow.CellStyle.Font.Bold = True
                    End With
                    ' Overwrites the file the converter just wrote, now with the title rows added.
                    MWB.SaveAs(sDestino)
                    ' Opens the saved workbook with its associated application. The 1 is passed as
                    ' the argument string.
                    Process.Start(sDestino, 1)
                End Using
            End If
        Catch ex As Exception
            ' Any failure during export, reopening, saving or launching ends up here as a message.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Mapas Análise")
        End Try
    End Sub

    ''' <summary>
    ''' CheckFileExists is False, so a new file name can be typed even though this is an Open
    ''' dialog. Cancelling returns Nothing.
    ''' </summary>
    Public Function OpenFile_Excel() As String
        Dim oD As New OpenFileDialog
        With oD
            .AddExtension = True
            ' The *.xls* pattern matches .xls, .xlsx and other extensions starting with xls.
            .Filter = "Excel |*.xls*"
            .Multiselect = False
            .Title = "Selecione um Ficheiro"
            .CheckFileExists = False
            .CheckPathExists = True
            .FileName = ""
        End With
        If oD.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return oD.FileName
        Else
            Return Nothing
        End If
    End Function


    Private Sub Bt_Ecra_Click(sender As System.Object, e As System.EventArgs) Handles Bt_Ecra.Click
        Print_MBA(1)
    End Sub
    Private Sub bt_Imp_Click(sender As System.Object, e As System.EventArgs) Handles bt_Imp.Click
        Print_MBA(2)
    End Sub
    ''' <summary>
    ''' iModo 1 opens a maximised preview; any other value shows the print dialog and prints only on
    ''' OK. The document is disposed on both paths.
    ''' </summary>
    Sub Print_MBA(ByVal iModo As Int32)
        Dim Myreport As New GridPrintDocumentAdv(Grid.TableControl)
        Myreport.DefaultPageSettings.Margins = New System.Drawing.Printing.Margins(10, 10, 10, 10) ' Setting the Margins for the Page
        Myreport.HeaderHeight = 40 ' Setting the height of the PageHeader
        Myreport.FooterHeight = 30 ' Setting the height of the PageFooter
        Myreport.DefaultPageSettings.Landscape = True ' Setting the PageOrientation to Landscape
        ' Header and footer are drawn by these handlers inside the 40 and 30 high bands set above.
        AddHandler Myreport.DrawGridPrintHeader, New GridPrintDocumentAdv.DrawGridHeaderFooterEventHandler(AddressOf Pd_DrawGridPrintHeader)
        AddHandler Myreport.DrawGridPrintFooter, New GridPrintDocumentAdv.DrawGridHeaderFooterEventHandler(AddressOf Pd_DrawGridPrintFooter)
        If iModo = 1 Then
            Dim dlg As System.Windows.Forms.PrintPreviewDialog
            dlg = New System.Windows.Forms.PrintPreviewDialog
            dlg.Document = Myreport
            dlg.UseAntiAlias = True
            dlg.WindowState = FormWindowState.Maximized
            dlg.ShowDialog()
            dlg.Dispose()
        Else
            Dim oPrint As New System.Windows.Forms.PrintDialog
            oPrint.Document = Myreport
            If oPrint.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Myreport.Print()
            End If
        End If
        Myreport.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the title centred horizontally near the top of the header band, offset 10 right and
    ''' down from the band's corner. Font, format and brush are disposed after each page's draw.
    ''' </summary>
    Private Sub Pd_DrawGridPrintHeader(ByVal sender As Object, ByVal e As GridPrintHeaderFooterTemplateArgs)
        Dim rect As System.Drawing.Rectangle = e.DrawRectangle
        Dim solidBrush As SolidBrush = New SolidBrush(Color.Black)
        Dim headerPrintFont As New System.Drawing.Font("Arial", 14, FontStyle.Bold)
        Dim formatL As New System.Drawing.StringFormat
        Dim sTexto As String
        formatL.Alignment = StringAlignment.Center
        formatL.LineAlignment = StringAlignment.Near
        sTexto = "Mapa de Custos - Detalhe" + vbCrLf
        e.Graphics.DrawString(sTexto, headerPrintFont, solidBrush, New RectangleF(rect.Location.X + 10, rect.Location.Y + 10, e.DrawRectangle.Width, e.DrawRectangle.Height), formatL)
        headerPrintFont.Dispose()
        formatL.Dispose()
        solidBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Draws "Pág. n de m" at the band's centre. It then switches to Far alignment so the current
    ''' date and time end at a point 100 left of the band's right edge and 20 above its bottom.
    ''' </summary>
    Private Sub Pd_DrawGridPrintFooter(ByVal sender As Object, ByVal e As GridPrintHeaderFooterTemplateArgs)
        Dim rect As System.Drawing.Rectangle = e.DrawRectangle
        Dim strFormat As System.Drawing.StringFormat = New System.Drawing.StringFormat
        strFormat.LineAlignment = StringAlignment.Center
        strFormat.Alignment = StringAlignment.Center
        Dim headerPrintFont As New System.Drawing.Font("Arial", 8)
        Dim solidBrush As SolidBrush = New SolidBrush(Color.Black)
        ' Drawing the PageNumber
        e.Graphics.DrawString(String.Format("Pág. {0} de {1}", e.PageNumber, e.PageCount), headerPrintFont, solidBrush, GridUtil.CenterPoint(rect), strFormat)
        ' Drawing the CurrentDate
        strFormat.LineAlignment = StringAlignment.Far
        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(String.Format("Data: {0}", Date.Now), headerPrintFont, solidBrush, New Point(rect.Right - 100, rect.Bottom - 20), strFormat)
        strFormat.Dispose()
        headerPrintFont.Dispose()
        solidBrush.Dispose()
    End Sub

End Class
