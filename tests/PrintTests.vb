' ANO's Ecrã through MapaAnual.Print_MBA, whose preview is read back and closed by a timer.
' Under Mono even a preview needs a printer: .ci/run makes a CUPS PDF queue the default.
Imports System.Drawing.Printing
Imports Syncfusion.GridHelperClasses

<Collection("BaseDados")>
Public Class PrintTests

    ' 45 more centres in 2027: the landscape preview takes two pages, and each page's header and
    ' footer are told its number and the real page count, in the bands above and below the grid.
    <Fact>
    Public Sub MapaAnual_Ecra_PaginasNumeradas()
        BaseDados.Executa("insert into ccusto select 'P' || k, 'Centro ' || k from generate_series(1, 45) k;
            insert into docgccab select 'FT', 2027, 'P', k, '2027-01-05', 0, 4, 1, 0, 1, 'C1', 'V1', 'FT P/' || k, k from generate_series(1, 45) k;
            insert into docgclin select 'FT', 2027, 'P', k, 1, 'ART1', 'Jantes', k, k, 0, 1, '', 0, '', 0, 0 from generate_series(1, 45) k;
            insert into u_isi_cdocgclin select 'FT', 2027, 'P', k, 1, 'P' || k from generate_series(1, 45) k")
        Dim seen As New List(Of String)
        Dim pages = 0
        Try
            Using f As New MapaAnual, t As New Timer With {.Interval = 200}
                f.Tb_Ano.Text = "2027"
                f.CriaDataTable()
                f.Processar()
                AddHandler t.Tick,
                    Sub()
                        Dim dlg = Application.OpenForms.OfType(Of PrintPreviewDialog)().FirstOrDefault()
                        If dlg Is Nothing Then Return
                        t.Stop()
                        Try
                            Dim pd = DirectCast(dlg.Document, GridPrintDocumentAdv)
                            AddHandler pd.DrawGridPrintHeader, Sub(s, e) seen.Add("H" & e.PageNumber & "/" & e.PageCount & " " & e.DrawRectangle.ToString())
                            AddHandler pd.DrawGridPrintFooter, Sub(s, e) seen.Add("F" & e.PageNumber & "/" & e.PageCount & " " & e.DrawRectangle.ToString())
                            Dim preview As New PreviewPrintController
                            pd.PrintController = preview
                            pd.Print()
                            Dim images = preview.GetPreviewPageInfo()
                            pages = images.Length
                            Assert.True(images(0).Image.Width > images(0).Image.Height, "landscape")
                        Finally
                            dlg.Close()
                        End Try
                    End Sub
                t.Start()
                f.Print_MBA(1)
            End Using
        Finally
            BaseDados.Executa("delete from u_isi_cdocgclin where ano = 2027; delete from docgclin where ano = 2027;
                delete from docgccab where ano = 2027; delete from ccusto where cod like 'P%'")
        End Try

        Assert.Equal(2, pages)
        ' Margins 10/10/25/25, header 50, footer 30, on A4 across (1169 by 827 hundredths of an inch).
        Dim expected As New List(Of String)
        For p = 1 To pages
            expected.Add("H" & p & "/2 {X=10,Y=0,Width=1149,Height=75}")
            expected.Add("F" & p & "/2 {X=10,Y=772,Width=1149,Height=55}")
        Next
        Assert.Equal(expected, seen)
    End Sub

End Class
