' The test database, shared by every test that reaches data.
' Put <Collection("BaseDados")> on the test class: its tests then run one at a time, after the
' fixture is made (take a BaseDados in the constructor only if you want the instance; its members
' are Shared). Once per run it:
' - drops and creates the PostgreSQL database valsanor_testes (role valsanor, password valsanor,
'   on localhost; VALSANOR_TESTES_BD names another, so that two runs at once keep apart) and
'   loads stubs/sqlserver.sql and tests/dados.sql (what the data holds: the top of dados.sql);
' - points PUBLIC at temp/<database name> and writes there LORVENO\VALSANOR.isi, the file the
'   screens read: [SQL] to that database, [Diversos] Recibos=REC, Guias=GTC, Ordens=OR,
'   ExcluirRecibos=('FS'), GuiasTerminadas=GTC;
' - sets Variaveis.mySession for Cl_Dados and Cl_Comissoes (a screen's Load sets it again from
'   that file).
' Tests that change data others read put it back.
Imports Npgsql

<CollectionDefinition("BaseDados")>
Public Class ColecaoBaseDados
    Implements ICollectionFixture(Of BaseDados)
End Class

Public Class BaseDados

    Public Shared ReadOnly Nome As String = If(Environment.GetEnvironmentVariable("VALSANOR_TESTES_BD"), "valsanor_testes")
    Private Const Servidor As String = "Host=localhost;Username=valsanor;Password=valsanor;Database="
    Public Shared ReadOnly Ligacao As String = Servidor & Nome
    Public Shared ReadOnly Publico As String = Path.Combine(Path.GetTempPath(), Nome)
    Public Shared ReadOnly FicheiroIni As String = Path.Combine(Publico, "LORVENO", "VALSANOR.isi")

    Public Sub New()
        NpgsqlConnection.ClearAllPools()
        Executa("drop database if exists " & Nome & " with (force)", Servidor & "postgres")
        Executa("create database " & Nome, Servidor & "postgres")
        Dim raiz = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(raiz, "stubs", "sqlserver.sql"))
            raiz = Path.GetDirectoryName(raiz.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Using cn As New NpgsqlConnection(Ligacao), cmd As New NpgsqlCommand(File.ReadAllText(Path.Combine(raiz, "stubs", "sqlserver.sql")) &
                                                                            File.ReadAllText(Path.Combine(raiz, "tests", "dados.sql")), cn)
            cn.Open()
            cmd.ExecuteNonQuery()
            cn.ReloadTypes() ' citext is new to this database
        End Using
        Environment.SetEnvironmentVariable("PUBLIC", Publico)
        Directory.CreateDirectory(Path.GetDirectoryName(FicheiroIni))
        File.WriteAllLines(FicheiroIni, {"[SQL]", "Servidor=localhost", "Username=valsanor", "Password=valsanor", "Empresa=" & Nome,
                                         "[Diversos]", "Recibos=REC", "Guias=GTC", "Ordens=OR", "ExcluirRecibos=('FS')", "GuiasTerminadas=GTC"})
        mySession = New cl_sessao With {.ConnectionString = Ligacao, .FicheiroIni = FicheiroIni, .Servidor = "localhost",
                                        .SqlUser = "valsanor", .SqlPassword = "valsanor", .NomeBaseDados = Nome}
    End Sub

    ''' <summary>Runs SQL straight on PostgreSQL (not through Geral).</summary>
    Public Shared Sub Executa(ByVal sSql As String, Optional ByVal sLigacao As String = Nothing)
        Using cn As New NpgsqlConnection(If(sLigacao, Ligacao)), cmd As New NpgsqlCommand(sSql, cn)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Reads SQL straight from PostgreSQL (not through Geral).</summary>
    Public Shared Function Consulta(ByVal sSql As String) As DataTable
        Dim t As New DataTable
        Using da As New NpgsqlDataAdapter(sSql, Ligacao)
            da.Fill(t)
        End Using
        Return t
    End Function

    ''' <summary>Each row as "a|b|c" of the columns named: numbers as 0.##, dates as dd-MM-yyyy,
    ''' both culture-free.</summary>
    Public Shared Function Linhas(ByVal t As DataTable, ParamArray colunas() As String) As String()
        Dim inv = Globalization.CultureInfo.InvariantCulture
        Return t.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", colunas.Select(
            Function(c)
                Dim v = r(c)
                If TypeOf v Is Date Then Return CDate(v).ToString("dd-MM-yyyy", inv)
                If TypeOf v Is Decimal OrElse TypeOf v Is Double Then Return CDec(v).ToString("0.##", inv)
                Return Convert.ToString(v, inv)
            End Function))).ToArray()
    End Function

End Class
