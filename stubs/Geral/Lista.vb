' Stand-in for the Geral library's pick list (the maker's library, which can't be had): a modal window
' titled Titulo, LarguraDaJanela wide, showing a table in the grid; a double-click or Enter on a row
' answers that row's record, Escape or closing answers Nothing.
Imports Syncfusion.Windows.Forms.Grid.Grouping

Public Class Lista

    Public Property Titulo As String = ""
    Public Property LarguraDaJanela As Integer = 600
    Public ReadOnly Property Grelha As New GridGroupingControl

    Public Sub Lista_Prepara(ByVal dt As DataTable)
        Grelha.DataSource = dt
        Grelha.BrowseOnly = True
    End Sub

    Public Function Lista_Mostra() As Syncfusion.Grouping.Record
        Using janela As New JanelaLista
            Dim escolhido As Syncfusion.Grouping.Record = Nothing
            janela.Text = Titulo
            janela.Width = LarguraDaJanela
            janela.Height = 450
            janela.StartPosition = FormStartPosition.CenterScreen
            Grelha.Dock = DockStyle.Fill
            janela.Controls.Add(Grelha)
            AddHandler Grelha.TableControlCellDoubleClick, Sub(s, e)
                                                               If e.Inner.RowIndex > 1 Then janela.Escolhe()
                                                           End Sub
            If janela.ShowDialog() = DialogResult.OK Then escolhido = Grelha.Table.CurrentRecord
            janela.Controls.Remove(Grelha)
            Return escolhido
        End Using
    End Function

    ''' <summary>The window of the list: Enter picks the current row, Escape closes it.</summary>
    Private Class JanelaLista
        Inherits Form

        Public Sub Escolhe()
            DialogResult = DialogResult.OK
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If keyData = Keys.Enter Then
                Escolhe()
                Return True
            ElseIf keyData = Keys.Escape Then
                DialogResult = DialogResult.Cancel
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function
    End Class

End Class
