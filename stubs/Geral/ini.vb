' Stands in for Geral.ini, the maker's reader of Windows-style settings files (the .isi file):
' [Section] and key=value lines, section and key compared without case.
Public Class ini

    Public Property FicheiroIni As String

    ''' <summary>The key's value, or "" when the file, the section or the key is missing. Every
    ''' caller passes False for the last argument or leaves it out; it changes nothing here.</summary>
    Public Function Ler(ByVal sSeccao As String, ByVal sChave As String, Optional ByVal bOpcao As Boolean = False) As String
        Dim linhas = LerLinhas()
        Dim i = Procura(linhas, sSeccao, sChave)
        If i < 0 Then Return ""
        Return linhas(i).Substring(linhas(i).IndexOf("="c) + 1).Trim()
    End Function

    ''' <summary>Sets the key in the section, keeping the rest of the file (for Base).</summary>
    Friend Sub Escrever(ByVal sSeccao As String, ByVal sChave As String, ByVal sValor As String)
        Dim linhas = LerLinhas()
        Dim i = Procura(linhas, sSeccao, sChave)
        If i >= 0 Then
            linhas(i) = sChave & "=" & sValor
        Else
            i = Procura(linhas, sSeccao, Nothing)
            If i < 0 Then
                linhas.Add("[" & sSeccao & "]")
                i = linhas.Count - 1
            End If
            linhas.Insert(i + 1, sChave & "=" & sValor)
        End If
        IO.File.WriteAllLines(FicheiroIni, linhas)
    End Sub

    Private Function LerLinhas() As List(Of String)
        If Not IO.File.Exists(FicheiroIni) Then Return New List(Of String)
        Return IO.File.ReadAllLines(FicheiroIni).ToList()
    End Function

    ' The line of the key in the section; with no key, the section's last key line (or its
    ' heading). -1 when not found.
    Private Shared Function Procura(ByVal linhas As List(Of String), ByVal sSeccao As String, ByVal sChave As String) As Integer
        Dim seccao As String = Nothing, ultima = -1
        For i = 0 To linhas.Count - 1
            Dim l = linhas(i).Trim()
            If l.StartsWith("[") AndAlso l.EndsWith("]") Then
                seccao = l.Substring(1, l.Length - 2).Trim()
                If String.Equals(seccao, sSeccao, StringComparison.OrdinalIgnoreCase) Then ultima = i
            ElseIf String.Equals(seccao, sSeccao, StringComparison.OrdinalIgnoreCase) AndAlso l.Contains("=") Then
                If sChave Is Nothing Then
                    ultima = i
                ElseIf String.Equals(l.Substring(0, l.IndexOf("="c)).Trim(), sChave, StringComparison.OrdinalIgnoreCase) Then
                    Return i
                End If
            End If
        Next
        Return If(sChave Is Nothing, ultima, -1)
    End Function

End Class
