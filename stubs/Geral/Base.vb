' Stands in for Geral.Base, the maker's set-up helpers: the settings folder, the dialog that
' writes the connection to the .isi file's [SQL] section, and the connection it names
' (Servidor, Username, Password and Empresa, the database, on PostgreSQL).
Imports Npgsql

Public Class Base

    Private Shared ReadOnly Chaves() As String = {"Servidor", "Username", "Password", "Empresa"}

    Public Sub Directoria_Criar(ByVal sDirectoria As String)
        IO.Directory.CreateDirectory(sDirectoria)
    End Sub

    ''' <summary>Asks for the four [SQL] values in a modal dialog and writes them to the file,
    ''' keeping its other sections. False when cancelled.</summary>
    Public Function Ligacaodados_Criar(ByVal sFicheiroIni As String) As Boolean
        Dim oIni As New ini With {.FicheiroIni = sFicheiroIni}
        Dim caixas As New List(Of TextBox)
        Using f As New Form With {.Text = "Ligação à base de dados", .FormBorderStyle = FormBorderStyle.FixedDialog,
                                  .StartPosition = FormStartPosition.CenterScreen, .MinimizeBox = False, .MaximizeBox = False,
                                  .ShowInTaskbar = False, .ClientSize = New Size(300, 160)}
            For i = 0 To 3
                f.Controls.Add(New Label With {.Text = Chaves(i), .Location = New Point(10, 13 + i * 28), .AutoSize = True})
                caixas.Add(New TextBox With {.Name = Chaves(i), .Text = oIni.Ler("SQL", Chaves(i)), .Location = New Point(90, 10 + i * 28),
                                             .Width = 200, .UseSystemPasswordChar = (i = 2)})
            Next
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(130, 125)}
            Dim cancelar As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel, .Location = New Point(215, 125)}
            f.Controls.AddRange(caixas.ToArray())
            f.Controls.AddRange({ok, cancelar})
            f.AcceptButton = ok
            f.CancelButton = cancelar
            If f.ShowDialog() <> DialogResult.OK Then Return False
        End Using
        For i = 0 To 3
            oIni.Escrever("SQL", Chaves(i), caixas(i).Text)
        Next
        Return True
    End Function

    ''' <summary>Reads [SQL], builds the connection string and fills the ByRef values; True only
    ''' when a connection to the database opens.</summary>
    Public Function LigacaoBaseDados(ByRef sConnectionString As String, ByRef sServidor As String, ByRef sUtilizador As String,
                                     ByRef sPassword As String, ByRef sBaseDados As String, ByVal sFicheiroIni As String) As Boolean
        Dim oIni As New ini With {.FicheiroIni = sFicheiroIni}
        sServidor = oIni.Ler("SQL", "Servidor")
        sUtilizador = oIni.Ler("SQL", "Username")
        sPassword = oIni.Ler("SQL", "Password")
        sBaseDados = oIni.Ler("SQL", "Empresa")
        sConnectionString = New NpgsqlConnectionStringBuilder With {.Host = sServidor, .Username = sUtilizador,
                                                                   .Password = sPassword, .Database = sBaseDados}.ConnectionString
        Try
            Using cn As New NpgsqlConnection(sConnectionString)
                cn.Open()
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
