' The Excel files of ANO (MapaAnual.GravaExcel, as .xls) and COMISS (frmMapaComissoes.GravaExcel,
' as .xlsx) on the test data, read back with NPOI.
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

<Collection("BaseDados")>
Public Class ExcelTests

    ''' <summary>
    ''' Built the way the sheets are expected to write the date in the header.
    ''' </summary>
    Private ReadOnly sHoje As String = "Data: " & Format(Now, "dd-MM-yyyy")

    Private Shared Function Abre(ByVal sFicheiro As String) As ISheet
        Using fs = File.OpenRead(sFicheiro)
            ' Create reads the whole workbook, so the sheet stays usable after the stream is
            ' closed.
            Return WorkbookFactory.Create(fs).GetSheetAt(0)
        End Using
    End Function

    ''' <summary>The cells of a range, by row, as "a|b|c": text, number as 0.00 (so apart from text),
    ''' "=" formula.</summary>
    Private Shared Function Celulas(ByVal sh As ISheet, ByVal sRange As String) As String()
        ' ValueOf gives zero-based bounds: "A6:O9" is rows 5 to 8 and columns 0 to 14.
        Dim a = CellRangeAddress.ValueOf(sRange)
        Return Enumerable.Range(a.FirstRow, a.LastRow - a.FirstRow + 1).Select(Function(r) String.Join("|",
            Enumerable.Range(a.FirstColumn, a.LastColumn - a.FirstColumn + 1).Select(
                Function(c)
                    ' A missing row or cell both read as "".
                    Dim cell = sh.GetRow(r)?.GetCell(c)
                    If cell Is Nothing Then Return ""
                    Select Case cell.CellType
                        ' Numbers get two decimals in the invariant culture, so 370 reads "370.00"
                        ' and cannot be confused with the text "370".
                        Case CellType.Numeric : Return cell.NumericCellValue.ToString("0.00", Globalization.CultureInfo.InvariantCulture)
                        ' Formulas are compared as written, not evaluated.
                        Case CellType.Formula : Return "=" & cell.CellFormula
                        Case Else : Return cell.ToString()
                    End Select
                End Function))).ToArray()
    End Function

    Private Shared Function Juntas(ByVal sh As ISheet) As String()
        Return Enumerable.Range(0, sh.NumMergedRegions).Select(Function(i) sh.GetMergedRegion(i).FormatAsString()).ToArray()
    End Function

    ' Three centres (dados.sql): rows 7 to 9, totals on row 11.
    <Fact>
    Public Sub MapaAnual_GravaExcel_TituloCentrosESomas()
        Dim sFicheiro = Path.Combine(Path.GetTempPath(), "valsanor_ano.xls")
        Using f As New MapaAnual
            f.Tb_Ano.Text = "2026"
            f.CriaDataTable()
            ' CriaDataTable makes the table and Processar fills it for the year in Tb_Ano.
            f.Processar()
            f.GravaExcel(sFicheiro)
        End Using
        Dim sh = Abre(sFicheiro)
        Assert.Equal({"A1:O1", "A3:O3"}, Juntas(sh))
        Assert.Equal({"Mapa Anual de Custos", "", "Ano 2026", sHoje}, Celulas(sh, "A1:A4"))
        ' Month cells without costs stay empty, and column O of each centre row sums C to N of
        ' that row.
        Assert.Equal({"C.Custo|Nome Centro Custo|Jan|Fev|Mar|Abr|Mai|Jun|Jul|Ago|Set|Out|Nov|Dez|Total",
                      "CC1|Obras|370.00||20.00||||||||||=SUM(C7:N7)",
                      "CC2||200.00||||||||||||=SUM(C8:N8)",
                      "CC3|Loja|||50.00||||||||||=SUM(C9:N9)"},
                     Celulas(sh, "A6:O9"))
        ' Row 11 sums rows 7 to 9 in every column from C to O.
        Assert.Equal({"|Totais|=SUM(C7:C9)|=SUM(D7:D9)|=SUM(E7:E9)|=SUM(F7:F9)|=SUM(G7:G9)|=SUM(H7:H9)|=SUM(I7:I9)|=SUM(J7:J9)|=SUM(K7:K9)|=SUM(L7:L9)|=SUM(M7:M9)|=SUM(N7:N9)|=SUM(O7:O9)"}, Celulas(sh, "A11:O11"))
        ' The empty third section of the format leaves zero cells blank.
        Assert.Equal("### ### ##0.00;-### ### ##0.00;;@", sh.GetRow(6).GetCell(2).CellStyle.GetDataFormatString())
        ' Column widths are in 1/256 of a character, so this is 45 characters.
        Assert.Equal(45 * 256, sh.GetColumnWidth(1))
    End Sub

    ' The four commissions that the recolhas of January to March give (see Comissoes), rows 9 to 12.
    <Fact>
    Public Sub Comissoes_GravaExcel_LinhasDasComissoesESomaDoValor()
        Dim sFicheiro = Path.Combine(Path.GetTempPath(), "valsanor_comiss.xlsx")
        Using f As New frmMapaComissoes
            ' Processa runs on the same form, so GravaExcel receives the recolhas of January to
            ' March.
            f.GravaExcel(sFicheiro, Comissoes.Processa(f, 1, 3, True))
        End Using
        Dim sh = Abre(sFicheiro)
        Assert.Equal({"A1:M1", "A3:M3", "A5:M5"}, Juntas(sh))
        ' The salesperson range in the title is the screen's default, "0" to "zzzzz".
        Assert.Equal({"Mapa de Comissões", "", "Ano  2026   Meses  Janeiro  a Março", "", "Comerciais 0    zzzzz", sHoje}, Celulas(sh, "A1:A6"))
        Assert.Equal({"Período|Comercial|Tipo|Id.Doc.|Data|Cliente|Nome Cliente|No.Jantes|Tp.Com.|Doc.|Com.Unit.|Valor|Vlr.Com."}, Celulas(sh, "A8:M8"))
        ' Columns A Período, B Comercial, C Tipo, D Id.Doc., F Cliente, H No.Jantes, K Com.Unit., M Vlr.Com.
        Assert.Equal({"2026/01|V1/Ana D'Abreu|Recolha|OR A/5|C1|4.00|2.50|10.00", "2026/01|V2/Rui|Recolha|OR A/9|C2|1.00|3.00|3.00",
                      "2026/01|V2/Rui|Recolha|OR A/6|C2|2.00|3.00|6.00", "2026/02|V1/Ana D'Abreu|Recolha|OR A/7|C3|1.00|0.00|0.00"},
                     Celulas(sh, "A9:M12").Select(Function(l) String.Join("|", l.Split("|"c).Where(Function(x, i) {0, 1, 2, 3, 5, 7, 10, 12}.Contains(i)))))
        ' Column E of row 9 holds the first commission's date, 05-01-2026, as a real date cell.
        Assert.True(DateUtil.IsCellDateFormatted(sh.GetRow(8).GetCell(4)))
        Assert.Equal(New Date(2026, 1, 5), sh.GetRow(8).GetCell(4).DateCellValue)
        ' Column I, Tp.Com., is written but hidden.
        Assert.True(sh.IsColumnHidden(8))
        ' EntireRow's font goes to the title row only.
        Dim titulo = sh.GetRow(0).GetCell(0).CellStyle.GetFont(sh.Workbook), dados = sh.GetRow(8).GetCell(0).CellStyle.GetFont(sh.Workbook)
        ' The title is 20 points and bold, while the data is 11 points and not bold.
        Assert.Equal("20 True 11 False", $"{titulo.FontHeightInPoints} {titulo.IsBold} {dados.FontHeightInPoints} {dados.IsBold}")
        ' Row 13 is left blank, and row 14 sums only Vlr.Com. over rows 9 to 12.
        Assert.Equal({"||||||Total||||||=SUM(M9:M12)"}, Celulas(sh, "A14:M14"))
    End Sub

End Class
