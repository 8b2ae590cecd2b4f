''' <summary>
''' Module members holding the application name and number, a shared session and alert colours,
''' visible project-wide.
''' </summary>
Module Variaveis

    Public Const sNomeAplicacao As String = "Mapas Análise"
    Public Const iNumeroAplicacao As Integer = 34

    Public mySession As cl_sessao

    Public myboxAlertBackColor As Color = Color.FromArgb(0, 115, 198)
    Public myboxAlertForekColor As Color = Color.White

End Module
