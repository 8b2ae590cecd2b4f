' Reads commercial documents, cost-centre movements, salespeople and clients from the company
' database as DataTables, and prepares the schema and data those reads need. Each query is built
' as a SQL string. Text values are embedded with each single quote doubled, and numbers are
' concatenated directly. The string then goes to Geral.AcessoDados along with the connection
' string held in mySession. Atualiza_isi_GcLin blanks quantity fields that the production and
' delivery-note queries could not convert to integers. CriaTabelas builds the table that holds
' calculated commissions.
Imports Geral.Functions
Imports Geral.Consultas

''' <summary>
''' Holds no state of its own. Every method creates a fresh Geral.AcessoDados and drops it
''' afterwards, so the methods can be called in any order once mySession.ConnectionString is set.
''' </summary>
Public Class Cl_Dados

    ''' <summary>
    ''' Returns one row per document line carrying a cost centre, with a signed value, for year
    ''' iAno. sCusto narrows the rows to one cost centre and iMes to one month.
    ''' </summary>
    Public Function LerMovimentos(ByVal iAno As Short, ByVal iMes As Short, ByVal sCusto As String) As DataTable

        Dim sSql As String = String.Empty
        sSql = " Select  u.CCusto+'/'+coalesce(cc.Descr,'') as  'CentroCusto',c.Data,c.TpDoc+'/'+c.Serie+'/'+Cast(c.NNumdoc as nvarchar(10)) as 'IdDoc',l.Artigo,l.Descr, "
        ' The sign factor is ABS(TpTerc - SinalCt) * 2 - 1. With TpTerc = 1, SinalCt = 1 gives 0 *
        ' 2 - 1 = -1, so the value is negated. SinalCt = 0 gives 1 * 2 - 1 = +1, so the value is
        ' kept as is.
        sSql += " (ABS(c.TPTERC - c.SINALCT) * 2 - 1)*l.Valor as Valor  "
        sSql += " From docgcCab As c  "
        sSql += " inner Join docgcLin as l  ON c.Tpdoc=l.TpDocum And c.Ano=l.Ano And c.Serie=l.Serie And c.NNUmdoc=l.NNumdoc  "
        sSql += " inner Join U_isi_CDocGcLin as u ON u.Tpdocum=l.TpDocum And u.Ano=l.Ano And u.Serie=l.Serie And u.NNUmdoc=l.NNumdoc And u.NumLinha=l.NumLinha  "
        sSql += " Left outer join Ccusto as cc ON cc.Cod=u.CCusto   "
        ' The fixed filters pin TpTerc to 1, which leaves the sign above depending on SinalCt
        ' alone. Headers with nvias = -1 are excluded.
        sSql += " where  c.nvias <> -1 And c.areag = 4 And c.TpTerc = 1 And c.natconta = 1  "

        sSql += " And c.ANO=" & iAno & " "

        ' Passing exactly "$$%$%%" adds no cost-centre condition, so every cost centre comes back.
        ' Any other value, even an empty string, is matched for equality.
        If sCusto = "$$%$%%" Then

        Else
            ' Doubling the single quotes keeps a code such as A'B inside the literal as 'A''B'.
            sSql += " And  u.CCusto='" & Replace(sCusto, "'", "''") & "' "

        End If


        ' A month of 0 means the whole year. Values 1 to 12 compare against the month of the
        ' document date.
        If iMes = 0 Then

        Else
            sSql += " And month(c.Data)=" & iMes & " "

        End If


        ' Sorting by the same "code/description" text shown in CentroCusto keeps each cost
        ' centre's rows together in date order.
        sSql += " order by u.CCusto+'/'+coalesce(cc.Descr,''), c.Data "

        Dim db As New Geral.AcessoDados
        db.ConectionString = mySession.ConnectionString.ToString
        LerMovimentos = db.DataTable_Get(sSql)
        db = Nothing

    End Function

    ''' <summary>
    ''' Totals the signed line values per cost centre and per calendar month of iAno. Each group
    ''' yields one row with CCusto, NomeCCusto, Mes and Valor.
    ''' </summary>
    Public Function LerCustos(ByVal iAno As Short) As DataTable


        Dim sSql As String = String.Empty
        ' It uses the same sign factor and header filters as LerMovimentos, so a month's Valor
        ' here equals the sum of that month's rows there.
        sSql = " Select  u.CCusto,coalesce(cc.Descr,'') as 'NomeCCusto',month(c.Data) as Mes,sum((ABS(c.TPTERC - c.SINALCT) * 2 - 1)*l.Valor) as Valor "
        sSql += " From docgcCab As c "
        sSql += " inner Join docgcLin as l  ON c.Tpdoc=l.TpDocum And c.Ano=l.Ano And c.Serie=l.Serie And c.NNUmdoc=l.NNumdoc "
        sSql += " inner Join U_isi_CDocGcLin as u ON u.Tpdocum=l.TpDocum And u.Ano=l.Ano And u.Serie=l.Serie And u.NNUmdoc=l.NNumdoc And u.NumLinha=l.NumLinha "
        sSql += " Left outer join Ccusto as cc ON cc.Cod=u.CCusto "
        sSql += "  where c.ano = " & iAno & " "
        sSql += " And c.nvias<>-1 "
        sSql += "  And c.areag=4 And c.TpTerc=1 And c.natconta=1 "
        ' cc.Descr has to be in the GROUP BY because the select list uses it. The left join makes
        ' it NULL for codes missing from Ccusto, and coalesce turns that NULL into ''.
        sSql += " group by  u.CCusto, cc.Descr, Month(c.Data)  "
        sSql += "  order by u.CCusto, Month(c.Data) "

        Dim db As New Geral.AcessoDados
        db.ConectionString = mySession.ConnectionString.ToString
        LerCustos = db.DataTable_Get(sSql)
        db = Nothing

    End Function

    Public Function ListaComerciais() As DataTable


        Dim ssql As String = String.Empty

        ' The alias Código is the column name that Cl_Listas.Comerciais reads back from the
        ' selected record.
        ssql = "SELECT Codigo AS Código, "
        ssql = ssql & " Nome AS 'Nome' "
        ssql = ssql & " FROM Vendedor "

        Dim db As New Geral.AcessoDados
        db.ConectionString = mySession.ConnectionString.ToString
        ListaComerciais = db.DataTable_Get(ssql)
        db = Nothing

    End Function

    ''' <summary>
    ''' Returns every column of the salesperson whose Codigo equals sCodigo. The result is empty
    ''' when no such code exists.
    ''' </summary>
    Public Function LerComercial(sCodigo As String) As DataTable

        Dim sSql As String = String.Empty
        sSql = "SELECT * "
        sSql += "From Vendedor"
        ' The N prefix sends the code as a Unicode literal, and doubling the quotes keeps embedded
        ' apostrophes inside it.
        sSql = sSql & " WHERE (Codigo = N'" & Replace(sCodigo, "'", "''") & "')"

        Dim db As New Geral.AcessoDados
        db.ConectionString = mySession.ConnectionString.ToString
        LerComercial = db.DataTable_Get(sSql)
        db = Nothing

    End Function

    ''' <summary>
    ''' Counts the base tables named sTab through INFORMATION_SCHEMA.TABLES, so views with that name
    ''' are not counted.
    ''' </summary>
    Public Function ExisteTabela(ByVal sTab As String) As Boolean
        Dim dtFecho As DataTable
        Dim sSql As String = String.Empty
        Try
            sSql = "SELECT COUNT(TABLE_CATALOG) AS Contador "
            sSql += " FROM            INFORMATION_SCHEMA.TABLES "
            sSql = sSql & " WHERE        (TABLE_TYPE = 'BASE TABLE') AND (TABLE_NAME = '" & Replace(sTab, "'", "''") & "')"
            Dim db As New Geral.AcessoDados
            db.ConectionString = mySession.ConnectionString.ToString
            dtFecho = db.DataTable_Get(sSql)
            ' A count of zero, or no row at all, returns True. A positive count returns False.
            If dtFecho.Rows.Count = 0 Then
                Return True
            Else
                If dtFecho.Rows(0)("Contador") = 0 Then
                    Return True
                Else
                    Return False

                End If
            End If
        Catch ex As Exception
            dtFecho = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates isi_Com_ComissoesCalculadas with the statement run directly. SQL Server rejects
    ''' CREATE TABLE when the table already exists.
    ''' </summary>
    Public Sub CriaTabelas()
        Dim ssql As String = String.Empty
        Dim db As New Geral.AcessoDados
        db.ConectionString = mySession.ConnectionString.ToString
        ssql = " CREATE TABLE [dbo].[isi_Com_ComissoesCalculadas]("
        ssql &= " [AnoProc] [smallint] Not NULL,    [MesProc] [smallint] Not NULL,    [Vendedor] [nvarchar](6) Not NULL,    [NomeVendedor] [nvarchar](50) NULL,    [Id] [Int] IDENTITY(1, 1) Not NULL,"
        ssql &= " [Tipo] [smallint] Not NULL,    [IdDoc] [nvarchar](40) NULL,    [Data] [DateTime] NULL,    [Cliente] [nvarchar](15) NULL,    [NomeCliente] [nvarchar](80) NULL,"
        ssql &= " [NoJantes] [money] NULL,    [TipoCom] [nvarchar](6) NULL,    [Doc] [nvarchar](40) NULL,    [ComUnit] [money] NULL,"
        ssql &= " [Valor] [money] NULL,"
        ssql &= " [Comissao] [money] NULL,"
        ' The clustered key (AnoProc, MesProc, Vendedor, Id, Tipo) includes the identity Id. Rows
        ' for the same year, month, salesperson and type can therefore repeat, and each one is
        ' told apart by Id.
        ssql &= " Constraint [PK_isi_Com_ComissoesCalculadas_1] PRIMARY KEY CLUSTERED "
        ssql &= " ( "
        ssql &= " [AnoProc] Asc,    [MesProc] ASC,    [Vendedor] Asc,"
        ssql &= " [Id] ASC,"
        ssql &= " [Tipo] Asc "
        ssql &= " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        ssql &= " ) ON [PRIMARY]"
        db.ExecutaSql(ssql)

    End Sub


    ''' <summary>
    ''' Returns every column of the client whose Codigo equals sCodigo, with the same quoting as
    ''' LerComercial.
    ''' </summary>
    Public Function LerCliente(sCodigo As String) As DataTable

        Dim sSql As String = String.Empty
        sSql = "SELECT * "
        sSql += "From Clientes"
        sSql = sSql & " WHERE (Codigo = N'" & Replace(sCodigo, "'", "''") & "')"

        Dim db As New Geral.AcessoDados
        db.ConectionString = mySession.ConnectionString.ToString
        LerCliente = db.DataTable_Get(sSql)
        db = Nothing

    End Function

    Public Function ListaClientes() As DataTable


        Dim ssql As String = String.Empty

        ' The Código alias must match the key that Cl_Listas.Clientes passes to GetValue.
        ssql = "SELECT Codigo AS Código, "
        ssql = ssql & " Nome AS 'Nome' "
        ssql = ssql & " FROM Clientes "

        Dim db As New Geral.AcessoDados
        db.ConectionString = mySession.ConnectionString.ToString
        ListaClientes = db.DataTable_Get(ssql)
        db = Nothing

    End Function

    ''' <summary>
    ''' Lists production document lines dated between the two dates that fall inside inclusive
    ''' client and salesperson code ranges. Optional text filters on the line's extra fields can
    ''' narrow the list further, and bPendentes keeps only pending lines.
    ''' </summary>
    Public Function LerProducao(ByVal sDataIncial As String, ByVal sDataFinal As String, ByVal sCl_In As String, ByVal sCl_Fin As String, ByVal sVnd_In As String, ByVal sVnd_Fin As String, ByVal sMarca As String, ByVal sModelo As String, ByVal sMatricula As String, ByVal sTamanho As String, ByVal sRefJante As String, ByVal sCor As String, ByVal sDecap As String, ByVal sWhereOrdens As String, ByVal bPendentes As Boolean) As DataTable

        Dim sSql As String = String.Empty
        ' Doc joins type, year, series, number and line with slashes, for example FT/2024/A/15/3,
        ' so each line gets its own key.
        sSql = " Select c.Data,concat(c.Tpdoc,'/',c.Ano,'/',c.Serie,'/',c.NNUMDOC ,'/',l.NumLinha) as Doc,c.VNumDoc,c.TERCEIRO as Cliente ,cl.Nome as NomeCliente "
        ' Each quantity field is converted only when IsNumeric accepts it. Otherwise it becomes 0,
        ' so a value such as "abc" yields NumJantes 0 instead of an error.
        sSql += " ,case when "
        sSql += " IsNumeric(le.NumJantes)>0 Then "
        sSql += " Convert(Integer, le.NumJantes) "
        sSql += " Else   0 end as NumJantes, "
        sSql += " l.ValorO as Valor  ,le.Marca,le.Tamanho ,le.RefJante,le.Cor,le.Decapagem ,le.Modelo,le.Matricula "
        sSql += " ,case "
        sSql += " when       IsNumeric(le.Tampas)>0 Then "
        sSql += " Convert(Integer, le.Tampas) "
        sSql += " Else  0 end as NoTampas "
        sSql += " ,case when "
        sSql += " IsNumeric(le.NumPneus)>0 Then "
        sSql += " Convert(Integer, le.NumPneus) "
        sSql += " Else "
        sSql += " 0 end as NumPneus "
        sSql += " ,case when "
        sSql += " IsNumeric(le.PneusNovos)>0 Then "
        sSql += " Convert(Integer, le.PNeusNovos) "
        sSql += " Else  0 end as PNeusNovos ,c.VENDEDOR as Vendedor,c.Data as DataDoc "
        sSql += " From docGcCab As c "
        sSql += " inner Join DOCGCLIN as l ON c.Ano=l.Ano And c.serie=l.SERIE And c.NNumdoc=l.NNUMDOC And c.Tpdoc=l.TPDOCUM "
        sSql += " inner Join U_ISI_DOCGCLIN as le ON l.Ano=le.Ano And l.SERIE =le.SERIE And l.NNUMDOC =le.NNUMDOC And l.Tpdocum=le.Tpdocum And l.NUMLINHA =le.NUMLINHA "
        sSql += " Left outer Join Clientes as cl ON cl.Codigo=c.Terceiro "
        ' CLDOCGC is left-joined per document, so its columns are NULL when a document has no row
        ' there.
        sSql += " Left outer Join CLDOCGC as cll ON cll.tipodoc=c.tpdoc And cll.ano=c.ano And cll.serie=c.Serie And cll.Ndoc=c.NNumdoc"
        sSql += " where  c.nvias<>-1 and l.LINANU <>-1 and c.Serie<>'0' "

        ' Style 102 expects the dates as yyyy.mm.dd text. Both bounds are inclusive, so a time of
        ' day on the final date can fall past a midnight bound.
        sSql += " and c.Data >= Convert(DateTime, '" & Replace(sDataIncial, "'", "''") & "', 102) and  c.Data <= Convert(DateTime, '" & Replace(sDataFinal, "'", "''") & "', 102) "

        ' sWhereOrdens is inserted verbatim between the date range and the remaining filters. It
        ' has to be empty or begin with a connective such as "and".
        sSql += " " & sWhereOrdens & ""

        ' Only lines with ValorO greater than zero are returned.
        sSql += " And l.VALORO >0 "

        ' The range bounds are compared as text. A client range "1" to "2" therefore also includes
        ' "10" and "15".
        sSql += " And c.Terceiro>='" & Replace(sCl_In, "'", "''") & "' and c.Terceiro<='" & Replace(sCl_Fin, "'", "''") & "' "
        sSql += " And c.Vendedor>='" & Replace(sVnd_In, "'", "''") & "' and c.Vendedor<='" & Replace(sVnd_Fin, "'", "''") & "' "

        ' Each text filter is added only when the value is non-empty. Nothing compares equal to ""
        ' in VB, so it also skips the filter. LIKE lets callers pass % or _ wildcards.
        If sMarca > "" Then sSql += " and le.Marca like '" & Replace(sMarca, "'", "''") & "' "

        If sModelo > "" Then sSql += " and le.Modelo like '" & Replace(sModelo, "'", "''") & "' "

        If sMatricula > "" Then sSql += " and le.Matricula like '" & Replace(sMatricula, "'", "''") & "' "

        If sTamanho > "" Then sSql += " and le.Tamanho like '" & Replace(sTamanho, "'", "''") & "' "

        If sRefJante > "" Then sSql += " and le.RefJante like '" & Replace(sRefJante, "'", "''") & "' "

        If sCor > "" Then sSql += " and le.Cor like '" & Replace(sCor, "'", "''") & "' "

        ' Decapagem is matched exactly, unlike the LIKE filters above.
        If sDecap > "" Then sSql += " and le.Decapagem ='" & Replace(sDecap, "'", "''") & "' "

        ' A line counts as pending when its quantity is positive and cl03 is 0 or NULL. A document
        ' with no CLDOCGC row gives NULL and so counts as pending.
        If bPendentes Then sSql += " and (l.Quant>0  and  (cll.cl03=0 or cll.cl03 is null))"

        sSql += " order by c.Data"

        Dim db As New Geral.AcessoDados
        db.ConectionString = mySession.ConnectionString.ToString
        LerProducao = db.DataTable_Get(sSql)
        db = Nothing


    End Function


    ''' <summary>
    ''' Returns the origin references (OrDoc, OrNum, OrSerie, OrAno, OrLin) of document lines in the
    ''' date, client and salesperson ranges. The columns match the parameters that LerGuia_Novo
    ''' filters on.
    ''' </summary>
    Public Function LerGuias(ByVal sDataIncial As String, ByVal sDataFinal As String, ByVal sCl_In As String, ByVal sCl_Fin As String, ByVal sVnd_In As String, ByVal sVnd_Fin As String, ByVal sWhereGuias As String) As DataTable

        Dim sSql As String = String.Empty

        sSql += " select l.OrDoc,l.OrNum,l.OrSerie,l.OrAno,l.OrLin,c.Data From docGcCab As c "

        sSql += " inner Join DOCGCLIN as l ON c.Ano=l.Ano And c.serie=l.SERIE And c.NNumdoc=l.NNUMDOC And c.Tpdoc=l.TPDOCUM "

        sSql += " where  c.nvias<>-1 and c.Serie<>'0' "

        ' OrDoc > '' and Artigo > '' drop both empty strings and NULLs, because a NULL comparison
        ' is never true.
        sSql += " and c.Data >= Convert(DateTime, '" & Replace(sDataIncial, "'", "''") & "', 102) and  c.Data <= Convert(DateTime, '" & Replace(sDataFinal, "'", "''") & "', 102) and l.OrDoc>'' and l.Artigo>''"

        ' sWhereGuias is spliced in unchanged and follows the same rule as sWhereOrdens in
        ' LerProducao.
        sSql += " " & sWhereGuias & ""
        sSql += " And c.Terceiro>='" & Replace(sCl_In, "'", "''") & "' and c.Terceiro<='" & Replace(sCl_Fin, "'", "''") & "' "
        sSql += " And c.Vendedor>='" & Replace(sVnd_In, "'", "''") & "' and c.Vendedor<='" & Replace(sVnd_Fin, "'", "''") & "' "

        Dim db As New Geral.AcessoDados
        db.ConectionString = mySession.ConnectionString.ToString
        LerGuias = db.DataTable_Get(sSql)
        db = Nothing


    End Function

    ''' <summary>
    ''' Fetches one line, selected by the document's own type, series, year, number and line number,
    ''' with the same columns and conversions as LerProducao.
    ''' </summary>
    Public Function LerGuia(ByVal sTpDoc As String, ByVal sSerie As String, ByVal iAno As Short, ByVal lNumero As Long, ByVal iLinha As Short) As DataTable

        Dim sSql As String = String.Empty
        sSql = " Select c.Data,concat(c.Tpdoc,'/',c.Ano,'/',c.Serie,'/',c.NNUMDOC,'/',l.NumLinha ) as Doc,c.VNumDoc,c.TERCEIRO as Cliente ,cl.Nome as NomeCliente "
        sSql += " ,case when "
        sSql += " IsNumeric(le.NumJantes)>0 Then "
        sSql += " Convert(Integer, le.NumJantes) "
        sSql += " Else   0 end as NumJantes, "
        sSql += " l.ValorO as Valor  ,le.Marca,le.Tamanho ,le.RefJante,le.Cor,le.Decapagem ,le.Modelo,le.Matricula "
        sSql += " ,case "
        sSql += " when       IsNumeric(le.Tampas)>0 Then "
        sSql += " Convert(Integer, le.Tampas) "
        sSql += " Else  0 end as NoTampas "
        sSql += " ,case when "
        sSql += " IsNumeric(le.NumPneus)>0 Then "
        sSql += " Convert(Integer, le.NumPneus) "
        sSql += " Else "
        sSql += " 0 end as NumPneus "
        sSql += " ,case when "
        sSql += " IsNumeric(le.PneusNovos)>0 Then "
        sSql += " Convert(Integer, le.PNeusNovos) "
        sSql += " Else  0 end as PNeusNovos ,c.VENDEDOR as Vendedor,c.Data as DataDoc "
        sSql += " From docGcCab As c "
        sSql += " inner Join DOCGCLIN as l ON c.Ano=l.Ano And c.serie=l.SERIE And c.NNumdoc=l.NNUMDOC And c.Tpdoc=l.TPDOCUM "
        sSql += " inner Join U_ISI_DOCGCLIN as le ON l.Ano=le.Ano And l.SERIE =le.SERIE And l.NNUMDOC =le.NNUMDOC And l.Tpdocum=le.Tpdocum And l.NUMLINHA =le.NUMLINHA "
        sSql += " Left outer Join Clientes as cl ON cl.Codigo=c.Terceiro "
        sSql += " Left outer Join CLDOCGC as cll ON cll.tipodoc=c.tpdoc And cll.ano=c.ano And cll.serie=c.Serie And cll.Ndoc=c.NNumdoc"
        sSql += " where  c.nvias<>-1 and l.LINANU <>-1 and c.Serie<>'0' "

        sSql += " And c.TpDoc='" & Replace(sTpDoc, "'", "''") & "' and c.Serie='" & Replace(sSerie, "'", "''") & "' "
        ' The year, number and line are numeric, so they are concatenated without quotes.
        sSql += " And c.Ano=" & iAno & " and c.NNumDoc=" & lNumero & " and le.NumLinha=" & iLinha & "  "

        Dim db As New Geral.AcessoDados
        db.ConectionString = mySession.ConnectionString.ToString
        LerGuia = db.DataTable_Get(sSql)
        db = Nothing

    End Function
    ''' <summary>
    ''' Returns the lines whose origin fields point at the given document and line, for example
    ''' lines copied from a delivery note. It uses the columns of LerGuia.
    ''' </summary>
    Public Function LerGuia_Novo(ByVal sTpDoc As String, ByVal sSerie As String, ByVal iAno As Short, ByVal lNumero As Long, ByVal iLinha As Short) As DataTable

        Dim sSql As String = String.Empty
        ' Doc omits the line number here, so rows from the same document share one Doc value.
        sSql = " Select c.Data,concat(c.Tpdoc,'/',c.Ano,'/',c.Serie,'/',c.NNUMDOC ) as Doc,c.VNumDoc,c.TERCEIRO as Cliente ,cl.Nome as NomeCliente "
        sSql += " ,case when "
        sSql += " IsNumeric(le.NumJantes)>0 Then "
        sSql += " Convert(Integer, le.NumJantes) "
        sSql += " Else   0 end as NumJantes, "
        sSql += " l.ValorO as Valor  ,le.Marca,le.Tamanho ,le.RefJante,le.Cor,le.Decapagem ,le.Modelo,le.Matricula "
        sSql += " ,case "
        sSql += " when       IsNumeric(le.Tampas)>0 Then "
        sSql += " Convert(Integer, le.Tampas) "
        sSql += " Else  0 end as NoTampas "
        sSql += " ,case when "
        sSql += " IsNumeric(le.NumPneus)>0 Then "
        sSql += " Convert(Integer, le.NumPneus) "
        sSql += " Else "
        sSql += " 0 end as NumPneus "
        sSql += " ,case when "
        sSql += " IsNumeric(le.PneusNovos)>0 Then "
        sSql += " Convert(Integer, le.PNeusNovos) "
        sSql += " Else  0 end as PNeusNovos ,c.VENDEDOR as Vendedor,c.Data as DataDoc "
        sSql += " From docGcCab As c "
        sSql += " inner Join DOCGCLIN as l ON c.Ano=l.Ano And c.serie=l.SERIE And c.NNumdoc=l.NNUMDOC And c.Tpdoc=l.TPDOCUM "
        sSql += " inner Join U_ISI_DOCGCLIN as le ON l.Ano=le.Ano And l.SERIE =le.SERIE And l.NNUMDOC =le.NNUMDOC And l.Tpdocum=le.Tpdocum And l.NUMLINHA =le.NUMLINHA "
        sSql += " Left outer Join Clientes as cl ON cl.Codigo=c.Terceiro "
        sSql += " Left outer Join CLDOCGC as cll ON cll.tipodoc=c.tpdoc And cll.ano=c.ano And cll.serie=c.Serie And cll.Ndoc=c.NNumdoc"
        sSql += " where  c.nvias<>-1 and l.LINANU <>-1 and c.Serie<>'0' "

        ' This filters on the l.Or* origin columns, not on the header keys that LerGuia uses.
        sSql += " And l.OrDoc='" & Replace(sTpDoc, "'", "''") & "' and l.OrSerie='" & Replace(sSerie, "'", "''") & "' "
        sSql += " And l.OrAno=" & iAno & " and l.OrNum=" & lNumero & " and l.OrLin=" & iLinha & "  "

        Dim db As New Geral.AcessoDados
        db.ConectionString = mySession.ConnectionString.ToString
        LerGuia_Novo = db.DataTable_Get(sSql)
        db = Nothing

    End Function

    ''' <summary>
    ''' Blanks the quantity fields of U_ISI_DOCGCLIN that cannot be converted to integers. All eight
    ''' updates go as one list to ExecutaSqlEmTransacao, and its Boolean becomes the result.
    ''' </summary>
    Public Function Atualiza_isi_GcLin() As Boolean

        Dim ssql As String = String.Empty
        Atualiza_isi_GcLin = False


        Dim lista As New List(Of String)
        ssql = " update U_ISI_DOCGCLIN "
        ssql += " set Tampas ='' "
        ' NOT applies to the comparison, so the statement clears non-empty values that IsNumeric
        ' rejects, such as "2x", and leaves existing empty strings alone.
        ssql += " where Not IsNumeric(Tampas) > 0 And Len(Tampas) > 0 "
        lista.Add(ssql)

        ssql = " update U_ISI_DOCGCLIN "
        ssql += " set NumPneus='' "
        ssql += " where Not IsNumeric(NumPneus) > 0 And Len(NumPneus) > 0 "
        lista.Add(ssql)

        ssql = " update U_ISI_DOCGCLIN "
        ssql += " set NumJantes='' "
        ssql += " where Not IsNumeric(NumJantes) > 0 And Len(NumJantes) > 0 "
        lista.Add(ssql)

        ssql = " update U_ISI_DOCGCLIN "
        ssql += " set PNeusNovos='' "
        ssql += " where Not IsNumeric(PNeusNovos) > 0 And Len(PNeusNovos) > 0 "
        lista.Add(ssql)

        ' IsNumeric accepts '.', but Convert to Integer fails on it. This second round of updates
        ' therefore clears '.' so the CASE expressions in the reading queries do not raise errors.
        ssql = " update U_ISI_DOCGCLIN "
        ssql += " set Tampas ='' "
        ssql += " where Tampas ='.'"
        lista.Add(ssql)


        ssql = " update U_ISI_DOCGCLIN "
        ssql += " set NumPneus='' "
        ssql += " where NumPneus ='.'"
        lista.Add(ssql)

        ssql = " update U_ISI_DOCGCLIN "
        ssql += " set NumJantes='' "
        ssql += " where NumJantes ='.' "
        lista.Add(ssql)

        ssql = " update U_ISI_DOCGCLIN "
        ssql += " set PNeusNovos='' "
        ssql += " where PNeusNovos ='.' "
        lista.Add(ssql)


        Dim db As New Geral.AcessoDados
        db.ConectionString = mySession.ConnectionString.ToString
        ' Nothing is changed outside the list, and the method returns False until the batch call
        ' reports otherwise.
        Atualiza_isi_GcLin = db.ExecutaSqlEmTransacao(lista)
        db = Nothing

    End Function

End Class
