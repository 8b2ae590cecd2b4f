''' <summary>
''' Shows pick lists of salespeople or clients and returns the code the user chose. Each method
''' loads the code and name through Cl_Dados and sets a 605-wide window with columns of 150 and 400.
''' It then returns the Código of the chosen record.
''' </summary>
Public Class Cl_Listas

    Public Function Comerciais() As String
        Dim V As New Cl_Dados
        Dim dt As New DataTable
        Dim sCod As String = String.Empty
        Dim tabela As Syncfusion.Grouping.Record
        Dim lista As New Geral.Lista

        Try

            dt = V.ListaComerciais
            lista.Titulo = "Lista de Comerciais"
            lista.LarguraDaJanela = 605
            lista.Lista_Prepara(dt)
            lista.Grelha.TableDescriptor.Columns(0).Width = 150
            lista.Grelha.TableDescriptor.Columns(1).Width = 400

            ' Lista_Mostra returns Nothing when no record was picked, and an empty code is
            ' returned in that case.
            tabela = lista.Lista_Mostra()
            If IsNothing(tabela) Then
                sCod = ""
            Else
                sCod = tabela.GetValue("Código").ToString
            End If

        Catch ex As Exception
            sCod = ""

        End Try
        lista = Nothing

        V = Nothing

        Return sCod

    End Function

    Public Function Clientes() As String
        Dim V As New Cl_Dados
        Dim dt As New DataTable
        Dim sCod As String = String.Empty
        Dim tabela As Syncfusion.Grouping.Record
        Dim lista As New Geral.Lista

        Try

            dt = V.ListaClientes
            lista.Titulo = "Lista de Clientes"
            lista.LarguraDaJanela = 605
            lista.Lista_Prepara(dt)
            lista.Grelha.TableDescriptor.Columns(0).Width = 150
            lista.Grelha.TableDescriptor.Columns(1).Width = 400

            tabela = lista.Lista_Mostra()
            If IsNothing(tabela) Then
                sCod = ""
            Else
                sCod = tabela.GetValue("Código").ToString
            End If

        Catch ex As Exception
            sCod = ""

        End Try
        lista = Nothing

        V = Nothing

        Return sCod

    End Function

End Class
