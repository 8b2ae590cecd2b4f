' Starts the application and opens one map window, chosen by matching the command-line argument
' without regard to case.
Namespace VALSANOR
Friend NotInheritable Class Program

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The main entry point for the application.
    ''' </summary>
    <STAThread>
    Shared Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        ' Any other argument, including none, matches no Case, so Main returns without showing a
        ' window.
        Select Case UCase(Command)

            Case "ANO"

                Application.Run(New MapaAnual)

            Case "COMISS"

                Application.Run(New frmMapaComissoes)

            Case "PROD"

                Application.Run(New FrmMapaProducao)

        End Select


    End Sub

End Class
End Namespace
