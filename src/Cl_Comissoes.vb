''' <summary>
''' Reads the source documents for sales commission processing from the database and writes the
''' calculated commission rows into isi_COM_ComissoesCalculadas. Receipt headers come from DOCCCCAB
''' and their lines from DOCCCLIN, invoice headers and pick-up slips from DocGCCab/DOCGCLIN, and
''' document types are checked against TPDOC. Recolha and guia rows from LerRecolhas, LerGuias or
''' LerRegistosRecolha share one column layout, which GravaRegistoComiss expects in the DataRow it
''' inserts. LerComCalculadas and ApagarComissoesCalculadas filter by the same period and seller
''' range. Every method builds its own Geral.AcessoDados from the session connection string and
''' drops the reference before returning, so no connection state is kept in the class.
''' </summary>
Public Class Cl_Comissoes

    Public Function LerRecibos_Cab(ByVal iAno As Int16, iMesI As Int16, iMesF As Int16, sWhere As String) As DataTable

        '--------------------------------------------------------------------------------------
        '   LER OS RECIBOS DO PERIODO - CABECALHOS 
        '--------------------------------------------------------------------------------------
        Dim strSQL As String = String.Empty
        Dim MDT As DataTable

        'CABEÇALHO
        strSQL = " Select * From DOCCCCAB as c  "
        ' sWhere is pasted straight after the NVIAS test, so it must be empty or start with its
        ' own " and ..." clause, or the statement will not parse.
        strSQL = strSQL & " WHERE (NVIAS <> - 1)  " & sWhere & ""
        ' Months are compared inside the single year c.Ano, so iMesI=3 and iMesF=5 keeps March to
        ' May, and iMesI greater than iMesF returns an empty table.
        strSQL = strSQL & " and  c.Ano=" & iAno & " and month(c.Data)>=" & iMesI & " and month(c.Data)<=" & iMesF & " "
        ' Rows are ordered by date first, then by payment series and number, so receipts dated the
        ' same day stay in document order.
        strSQL = strSQL & " order by c.data,c.seriepgt,c.numdoc"

        Dim cDS As New Geral.AcessoDados
        cDS.ConectionString = Variaveis.mySession.ConnectionString.ToString()

        ' The table is whatever DataTable_Get returns for the statement; nothing here checks it
        ' for Nothing or for zero rows.
        MDT = cDS.DataTable_Get(strSQL)
        cDS = Nothing
        Return MDT
    End Function

    Public Function LerRecibos_Lin(ByVal sTpDoc As String, ByVal iAno As Int16, ByVal sSerie As String,
                                   ByVal lNoDoc As Long, ByVal sExcluirRec As String) As DataTable
        '--------------------------------------------------------------------------------------
        '   LER AS LINHAS DE CADA RECIBO 
        '--------------------------------------------------------------------------------------
        Dim strSQL As String = String.Empty
        Dim MDT As DataTable

        'CABEÇALHO
        strSQL = " Select * From DOCCCLIN as l "
        ' The inner join to Tpdoc adds the line's document type columns, and it drops any line
        ' whose Tpdocl has no matching Tpdoc code.
        strSQL = strSQL & " inner Join Tpdoc as t on l.Tpdocl=t.Codigo "
        ' A receipt is identified by four parts together: type, number, series and year; leaving
        ' out any of them could mix lines from different receipts.
        strSQL = strSQL & " where l.TipoD ='" & sTpDoc & "' and l.NumD=" & lNoDoc & " and l.SerieD='" & sSerie & "' and l.Ano=" & iAno & " "

        ' For strings, "> """ holds for any non-empty value, so an empty sExcluirRec skips the
        ' exclusion entirely.
        If sExcluirRec > "" Then
            ' sExcluirRec is appended after "not in" as written, so it must already be a
            ' parenthesised list such as ('X','Y').
            strSQL = strSQL & " and l.tpdocl not in " & sExcluirRec
        End If

        Dim cDS As New Geral.AcessoDados
        cDS.ConectionString = Variaveis.mySession.ConnectionString.ToString()

        MDT = cDS.DataTable_Get(strSQL)
        cDS = Nothing
        Return MDT
    End Function

    Public Function LerFaturas_Cab(ByVal sTpDoc As String, ByVal iAno As Int16, ByVal sSerie As String,
                                   ByVal lNoDoc As Long) As DataTable

        Dim strSQL As String = String.Empty
        Dim MDT As DataTable

        'CABEÇALHO
        strSQL = " Select * From DocGCCab as c "
        ' Invoice headers are matched on NNumdoc, not NumDoc, together with type, series and year.
        strSQL = strSQL & " where c.Tpdoc ='" & sTpDoc & "' and c.NNumdoc=" & lNoDoc & " and c.Serie='" & sSerie & "' and c.Ano=" & iAno & " "

        Dim cDS As New Geral.AcessoDados
        cDS.ConectionString = Variaveis.mySession.ConnectionString.ToString()

        MDT = cDS.DataTable_Get(strSQL)
        cDS = Nothing

        Return MDT
    End Function

    Public Function LerComissComercial(ByVal sComerc As String) As DataTable
        Dim strSQL As String = String.Empty
        Dim MDT As DataTable

        'CABEÇALHO
        strSQL = " Select * From isi_COM_Comerciais  "
        ' Unlike most queries in this class, the seller code is bound as the parameter @Comerc and
        ' not joined into the text.
        strSQL = strSQL & " where Comercial =@Comerc "

        Dim cDS As New Geral.AcessoDados
        cDS.ConectionString = Variaveis.mySession.ConnectionString.ToString()

        MDT = cDS.DataTable_Get(strSQL, New SqlClient.SqlParameter("@Comerc", sComerc))
        cDS = Nothing

        Return MDT
    End Function

    Public Function GravaTabela(ByVal sDocLiq As String, ByVal dDataDoc As Date, ByVal dDataVenc As Date, ByVal dValorDoc As Decimal,
                               ByVal sDocRec As String, ByVal dDataRec As Date, dValorRec As Decimal, ByVal dMrg As Decimal,
                               ByVal sGrp As String, ByVal dValorGrp As Decimal, ByVal dComBase As Decimal, ByVal dComCor As Decimal,
                               sComer As String, ByVal dValorCom As Decimal, ByVal dValorPagar As Decimal,
                               ByVal dValorBase As Decimal, ByVal iAnoProc As Int16, ByVal iMesProc As Int16, iTemp As Int16) As Boolean


        Dim strSQL As String = String.Empty
        Dim bRet As Boolean = False
        Dim Sql As New List(Of String)

        strSQL = "INSERT INTO [dbo].[isi_COM_ComissoesCalculadas] "
        ' The column list holds nineteen names, which must line up one for one with the nineteen
        ' values built below.
        strSQL = strSQL & " ([AnoProc],[MesProc],[DocLiquidado],[DataDocLiquidado],[DataVenc],[ValorDocumentoLiq],[DocRecibo],[DataRecebimento],[ValorRecebimento],[ValorBaseComissao],[Margem],[Grupo]"
        strSQL = strSQL & " ,[ValorGrupo],[ComBase],[ComCorrigida],[Vendedor],[ValorCom],[ValorPagar],Especial) "
        ' Dates are written as yyyy-MM-dd text, so the database reads them the same way whatever
        ' the client's regional settings.
        strSQL = strSQL & " VALUES (" & iAnoProc & "," & iMesProc & ",'" & sDocLiq & "','" & Format(dDataDoc, "yyyy-MM-dd") & "', '" & Format(dDataVenc, "yyyy-MM-dd") & "' ,"
        ' Each Decimal becomes text in the current culture, and Replace turns a decimal comma into
        ' a point, so 12,50 is sent as '12.50'. The values go in as quoted strings.
        strSQL = strSQL & " '" & Replace(dValorDoc, ",", ".") & "','" & sDocRec & "' ,'" & Format(dDataRec, "yyyy-MM-dd") & "' ,'" & Replace(dValorRec, ",", ".") & "','" & Replace(dValorBase, ",", ".") & "','" & Replace(dMrg, ",", ".") & "', '" & sGrp & "' ,'" & Replace(dValorGrp, ",", ".") & "' ,"
        ' iTemp fills the Especial column unquoted, as a plain number.
        strSQL = strSQL & " '" & Replace(dComBase, ",", ".") & "', '" & Replace(dComCor, ",", ".") & "', '" & sComer & "','" & Replace(dValorCom, ",", ".") & "', '" & Replace(dValorPagar, ",", ".") & "'," & iTemp & " "

        strSQL = strSQL & " ) "
        ' The single INSERT is wrapped in a list because ExecutaSqlEmTransacao takes a list of
        ' statements; its Boolean is returned unchanged.
        Sql.Add(strSQL)

        Dim cDS As New Geral.AcessoDados
        cDS.ConectionString = Variaveis.mySession.ConnectionString.ToString()

        bRet = cDS.ExecutaSqlEmTransacao(Sql)
        cDS = Nothing

        Return bRet
    End Function

    Public Function LerPD_Lin(ByVal sTpDoc As String, ByVal iAno As Int16, ByVal sSerie As String,
                                   ByVal lNoDoc As Long) As DataTable
        '--------------------------------------------------------------------------------------
        '   LER AS LINHAS DE CADA RECIBO 
        '--------------------------------------------------------------------------------------
        Dim strSQL As String = String.Empty
        Dim MDT As DataTable

        'CABEÇALHO
        strSQL = " Select * From DOCCCLIN as l "
        strSQL = strSQL & " inner Join Tpdoc as t on l.Tpdocl=t.Codigo "
        ' Same lines query as LerRecibos_Lin, but no document types are excluded.
        strSQL = strSQL & " where l.TipoD ='" & sTpDoc & "' and l.NumD=" & lNoDoc & " and l.SerieD='" & sSerie & "' and l.Ano=" & iAno & " "

        Dim cDS As New Geral.AcessoDados
        cDS.ConectionString = Variaveis.mySession.ConnectionString.ToString()

        MDT = cDS.DataTable_Get(strSQL)
        cDS = Nothing
        Return MDT
    End Function

    Public Function VerificaPD(ByVal sTpDoc As String) As DataTable
        Dim sSQL As String = String.Empty
        Dim MDT As DataTable

        ' A row is returned only when the code belongs to ENTIDADE 2 and AREAG 7; an empty table
        ' means the type does not meet those filters.
        sSQL = " Select * From TPDOC Where (ENTIDADE = 2) And (AREAG = 7) and Codigo='" & sTpDoc & "' "

        Dim cDS As New Geral.AcessoDados
        cDS.ConectionString = Variaveis.mySession.ConnectionString.ToString()

        MDT = cDS.DataTable_Get(sSQL)
        cDS = Nothing
        Return MDT
    End Function

    Public Function VerificaFT(ByVal sTpDoc As String) As DataTable
        Dim sSQL As String = String.Empty
        Dim MDT As DataTable

        ' Like VerificaPD, but the type must be in AREAG 4 with ENTIDADE 2 and NATCONTA 1, so one
        ' code can pass one check and fail the other.
        sSQL = " Select * From TPDOC Where (AREAG = 4) AND (ENTIDADE = 2) AND (NATCONTA = 1) and Codigo='" & sTpDoc & "' "

        Dim cDS As New Geral.AcessoDados
        cDS.ConectionString = Variaveis.mySession.ConnectionString.ToString()

        MDT = cDS.DataTable_Get(sSQL)
        cDS = Nothing
        Return MDT

    End Function

    Public Function LerComCalculadas(ByVal iMesI As Int16, iMesF As Int16, ByVal iAno As String,
                                     ByVal sCom_I As String, sCom_F As String) As DataTable
        Dim strSQL As String = String.Empty
        Dim MDT As DataTable

        ' The year and both seller bounds are parameters, while the months are concatenated.
        ' Vendedor is compared as text, so the range follows string order: "10" sorts before "9".
        strSQL = " Select * From isi_COM_ComissoesCalculadas  where AnoProc=@Ano and MesProc>=" & iMesI & " and MesProc<=" & iMesF & "  and Vendedor>=@Com_I and Vendedor<=@Com_F "

        Dim cDS As New Geral.AcessoDados
        cDS.ConectionString = Variaveis.mySession.ConnectionString.ToString()

        MDT = cDS.DataTable_Get(strSQL, New SqlClient.SqlParameter("@Ano", iAno), New SqlClient.SqlParameter("@Com_I", sCom_I), New SqlClient.SqlParameter("@Com_F", sCom_F))
        cDS = Nothing

        Return MDT
    End Function

    Public Function ApagarComissoesCalculadas(ByVal iMesI As Int16, iMesF As Int16, ByVal iAno As String,
                                     ByVal sCom_I As String, sCom_F As String) As Boolean
        Dim strSQL As String = String.Empty
        Dim bRet As Boolean = False

        ' Uses the same filter as LerComCalculadas, so it deletes exactly the rows that method
        ' would read for the same arguments.
        strSQL = "DELETE FROM isi_COM_ComissoesCalculadas where AnoProc=@Ano and MesProc>=" & iMesI & " and MesProc<=" & iMesF & "  and Vendedor>=@Com_I and Vendedor<=@Com_F "

        Dim cDS As New Geral.AcessoDados
        cDS.ConectionString = Variaveis.mySession.ConnectionString.ToString()

        ' The result is the Boolean from ExecutaSql; deleting zero rows is not shown to count as
        ' failure here.
        bRet = cDS.ExecutaSql(strSQL, New SqlClient.SqlParameter("@Ano", iAno), New SqlClient.SqlParameter("@Com_I", sCom_I), New SqlClient.SqlParameter("@Com_F", sCom_F))
        cDS = Nothing
        Return bRet
    End Function
    Public Function LerComissoes_Imp(ByVal iAno As Int16, iMesI As Int16, iMesF As Int16,
                                     ByVal sVendI As String, sVendF As String) As DataTable
        Dim strSQL As String = String.Empty
        Dim MDT As DataTable

        ' Periodo is the year, a slash and a two-digit month: right('00'+'7',2) gives '07', and
        ' right('00'+'12',2) gives '12'.
        strSQL = " Select cast(Anoproc as nvarchar(4))+'/'+right('00'+cast(mesproc as nvarchar(2)),2) as Periodo,Vendedor+'/'+NomeVendedor as Comercial, "
        ' Only Tipo 1 is labelled Recolha; any other value, including the 2 used for guia rows, is
        ' shown as Recibo.
        strSQL = strSQL & " case when Tipo=1 then 'Recolha' else 'Recibo' End as Tipo , "
        strSQL = strSQL & " IdDoc, Data, Cliente, NomeCliente, NoJantes, TipoCom, Doc,  ComUnit, Valor, Comissao "
        strSQL = strSQL & " From isi_COM_ComissoesCalculadas  "
        strSQL = strSQL & " where AnoProc=" & iAno & " and MesProc>=" & iMesI & " and MesProc<=" & iMesF & " and Vendedor>=@Com_I and Vendedor<=@Com_F  "
        ' The sort repeats the Periodo expression, so rows are grouped by period, then seller,
        ' then type, then date.
        strSQL = strSQL & " order by cast(Anoproc as nvarchar(4))+'/'+right('00'+cast(mesproc as nvarchar(2)),2),Vendedor,Tipo,Data "

        Dim cDS As New Geral.AcessoDados
        cDS.ConectionString = Variaveis.mySession.ConnectionString.ToString()

        MDT = cDS.DataTable_Get(strSQL, New SqlClient.SqlParameter("@Com_I", sVendI), New SqlClient.SqlParameter("@Com_F", sVendF))
        cDS = Nothing

        Return MDT
    End Function

    Public Function LerRegistosRecolha(ByVal iMesI As Int16, ByVal iMesF As Int16, ByVal iAno As String,
                                       ByVal sCom_I As String, ByVal sCom_F As String, ByVal sLike As String,
                                       sWhere As String) As DataTable

        '------------------------------------------------------------
        ' LER AS RECOLHAS E GUIAS DE RECOLHA 
        '------------------------------------------------------------
        Dim strSQL As String = String.Empty
        Dim MDT As DataTable

        'RECOLHAS
        strSQL = " Select c.Ano as AnoProc,month(c.Data) as MesProc,c.VENDEDOR As Vendedor ,v.Nome As NomeVendedor ,1 As Tipo, "
        ' Single quotes are removed from the client name here, which is why GravaRegistoComiss can
        ' embed NomeCliente without doubling quotes.
        strSQL = strSQL & " c.VNUMDOC  As IdDoc,c.data As Data,c.terceiro As Cliente,replace(cl.Nome,'''','') As NomeCliente, "
        strSQL = strSQL & " u.NUMJANTES as NoJantes, cl.TIPOA As TipoCom,'' as Doc,"
        strSQL = strSQL & " Case when "
        strSQL = strSQL & " t.Descr Is null then 0 "
        strSQL = strSQL & " Else "
        ' TipTerA.Descr holds the unit commission as text with a decimal comma; '1,5' becomes
        ' '1.5' and then 1.50. A client type with no TipTerA row gives 0.
        strSQL = strSQL & " Convert(NUMERIC(10, 2), Replace(t.Descr,',','.'))"
        strSQL = strSQL & " End As ComUnit, 0 As Valor, "
        strSQL = strSQL & " Case when "
        ' The total is 0 when NumJantes does not start with a digit. Otherwise it is the unit
        ' value times NumJantes, so '1,5' and '4' give 6.00.
        strSQL = strSQL & " substring(u.NumJantes, 1, 1)<'0' or SUBSTRING (u.NumJantes,1,1)>'9' then 0"
        strSQL = strSQL & " Else"
        strSQL = strSQL & " Case when"
        strSQL = strSQL & " t.descr Is null then 0"
        strSQL = strSQL & " Else  Convert(NUMERIC(10, 2), Replace(t.Descr,',','.'))*CONVERT(NUMERIC(10,2),REPLACE(u.NUMJANTES,',','.'))"
        strSQL = strSQL & " End"
        strSQL = strSQL & " End"
        strSQL = strSQL & " As ComTotal"
        strSQL = strSQL & " From DocgcCab As c "
        strSQL = strSQL & " inner Join DOCGCLIN as l ON l.TpDocum=c.Tpdoc And l.Serie=c.Serie And l.Ano=c.Ano And l.NNumdoc=c.NNumdoc "
        strSQL = strSQL & " inner Join U_isi_DOCGCLIN as u ON u.TpDocum=l.Tpdocum And u.Serie=l.Serie And u.Ano=l.Ano And u.NNumdoc=l.NNumdoc And u.NUMLINHA =l.NumLinha "
        strSQL = strSQL & " inner Join Clientes as cl ON cl.Codigo=c.terceiro "
        ' Left joins keep a recolha whose client type or seller is missing, leaving the unit value
        ' at 0 and the seller name null.
        strSQL = strSQL & " Left outer join TipTerA as t ON t.Codigo=cl.TipoA "
        strSQL = strSQL & " Left outer join Vendedor as v ON v.Codigo=c.Vendedor "
        strSQL = strSQL & " where c.nvias <> -1 And c.SERIE <> '0'"
        strSQL = strSQL & " And c.ano=" & iAno & ""
        strSQL = strSQL & " And month(c.Data)>=" & iMesI & " and month(c.Data)<=" & iMesF & " "
        ' "u.NUMJANTES > ''" keeps only lines with a non-empty jantes count. sWhere follows and
        ' must bring its own leading "and".
        strSQL = strSQL & " and u.NUMJANTES >'' " & sWhere & " "
        strSQL = strSQL & " union All "
        ' The second SELECT produces the guia rows (Tipo 2), with no jantes count and no client
        ' type.
        strSQL = strSQL & " Select c.Ano As AnoProc,month(c.Data) As MesProc,c.Vendedor As Vendedor,v.NOME As NomeVendedor ,2 As Tipo,c.VNUMDOC  As IdDoc,c.Data As Data,c.Terceiro As Cliente,replace(cl.Nome,'''','') As NomeCliente,0 as NoJantes, "
        strSQL = strSQL & " '' as TipoCom, "
        ' When a line's quantity is 0, Doc shows the first later line that names this one as its
        ' origin, as type/number/series/year. Any other quantity gives an empty Doc.
        strSQL = strSQL & " Case l.Quant "
        strSQL = strSQL & " when 0 then "
        strSQL = strSQL & " (select top 1 concat(tpdocum,'/',NNumDoc,'/',Serie,'/',Ano) from DOCGCLIN as ll "
        strSQL = strSQL & " where ll.OrDoc = c.TpDoc And ll.orNum = c.NNUMDOC "
        strSQL = strSQL & " And ll.ORLIN = l.NUMLINHA "
        strSQL = strSQL & " And ll.ORSERIE =c.SERIE And ll.ORANO =c.Ano) "
        strSQL = strSQL & " Else '' end as Doc,v.COMISSAO as ComUnit,"
        ' The commission is the line value times the seller's percentage: VALORO 200 with COMISSAO
        ' 5 gives round(200*5/100, 2) = 10.00.
        strSQL = strSQL & " l.VALORO as Valor, round(l.VALORO * v.COMISSAO / 100, 2) as ComTotal"
        strSQL = strSQL & " From DOCGCCAB As c"
        strSQL = strSQL & " inner Join DOCGCLIN as l ON c.Ano=l.Ano And c.serie=l.SERIE And c.NNumdoc=l.NNUMDOC And c.Tpdoc=l.TPDOCUM "
        strSQL = strSQL & " inner Join U_ISI_DOCGCLIN as le ON l.Ano=le.Ano And l.SERIE =le.SERIE And l.NNUMDOC =le.NNUMDOC And l.Tpdocum=le.Tpdocum And l.NUMLINHA =le.NUMLINHA "
        strSQL = strSQL & " Left outer Join Clientes as cl ON cl.Codigo=c.Terceiro"
        strSQL = strSQL & " Left outer join VENDEDOR as v ON v.CODIGO =c.Vendedor"
        strSQL = strSQL & " where  " & " c.nvias<>-1 and c.serie<>'0' " & sWhere & " "
        strSQL = strSQL & " And c.ano=" & iAno & ""
        strSQL = strSQL & " And month(c.Data)>=" & iMesI & " And month(c.Data)<=" & iMesF & " "
        strSQL = strSQL & " And "
        ' A line with no later line pointing to it gives NULL here, and NULL LIKE never matches,
        ' so those lines drop out of the guia rows.
        strSQL = strSQL & " (Select top 1 concat(tpdocum,'/',NNumDoc,'/',Serie,'/',Ano) from DOCGCLIN as ll"
        strSQL = strSQL & " where ll.OrDoc = c.TpDoc And ll.orNum = c.NNUMDOC "
        strSQL = strSQL & " And ll.ORLIN = l.NUMLINHA "
        ' sLike is used as a LIKE pattern on the type/number/series/year key, so wildcards in it
        ' apply.
        strSQL = strSQL & " And ll.ORSERIE = c.SERIE And ll.ORANO = c.Ano) Like '" & sLike & "' "
        ' ORDER BY applies to the whole union and sorts all rows by seller, then type, then date.
        strSQL = strSQL & " order by c.Vendedor, Tipo, c.Data"

        Dim cDS As New Geral.AcessoDados
        cDS.ConectionString = Variaveis.mySession.ConnectionString.ToString()

        MDT = cDS.DataTable_Get(strSQL)
        cDS = Nothing

        Return MDT
    End Function

    Public Function LerRecolhas(ByVal iMesI As Int16, ByVal iMesF As Int16, ByVal iAno As String,
                                       ByVal sCom_I As String, ByVal sCom_F As String, ByVal sLike As String,
                                       sWhere As String) As DataTable

        '------------------------------------------------------------
        ' LER AS RECOLHAS 
        '------------------------------------------------------------
        Dim strSQL As String = String.Empty
        Dim MDT As DataTable

        'RECOLHAS
        strSQL = " Select c.Ano as AnoProc,month(c.Data) as MesProc,c.VENDEDOR As Vendedor ,v.Nome As NomeVendedor ,1 As Tipo, "
        strSQL = strSQL & " c.VNUMDOC  As IdDoc,c.data As Data,c.terceiro As Cliente,replace(cl.Nome,'''','') As NomeCliente, "
        strSQL = strSQL & " u.NUMJANTES as NoJantes, cl.TIPOA As TipoCom,'' as Doc,"
        strSQL = strSQL & " Case when "
        strSQL = strSQL & " t.Descr Is null then 0 "
        strSQL = strSQL & " Else "
        strSQL = strSQL & " Convert(NUMERIC(10, 2), Replace(t.Descr,',','.'))"
        strSQL = strSQL & " End As ComUnit, 0 As Valor, "
        strSQL = strSQL & " Case when "
        strSQL = strSQL & " substring(u.NumJantes, 1, 1)<'0' or SUBSTRING (u.NumJantes,1,1)>'9' then 0"
        strSQL = strSQL & " Else"
        strSQL = strSQL & " Case when"
        strSQL = strSQL & " t.descr Is null then 0"
        strSQL = strSQL & " Else  Convert(NUMERIC(10, 2), Replace(t.Descr,',','.'))*CONVERT(NUMERIC(10,2),REPLACE(u.NUMJANTES,',','.'))"
        strSQL = strSQL & " End"
        strSQL = strSQL & " End"
        strSQL = strSQL & " As ComTotal"
        strSQL = strSQL & " From DocgcCab As c "
        strSQL = strSQL & " inner Join DOCGCLIN as l ON l.TpDocum=c.Tpdoc And l.Serie=c.Serie And l.Ano=c.Ano And l.NNumdoc=c.NNumdoc "
        strSQL = strSQL & " inner Join U_isi_DOCGCLIN as u ON u.TpDocum=l.Tpdocum And u.Serie=l.Serie And u.Ano=l.Ano And u.NNumdoc=l.NNumdoc And u.NUMLINHA =l.NumLinha "
        strSQL = strSQL & " inner Join Clientes as cl ON cl.Codigo=c.terceiro "
        strSQL = strSQL & " Left outer join TipTerA as t ON t.Codigo=cl.TipoA "
        strSQL = strSQL & " Left outer join Vendedor as v ON v.Codigo=c.Vendedor "
        strSQL = strSQL & " where c.nvias <> -1 And c.SERIE <> '0' "
        strSQL = strSQL & " And c.ano=" & iAno & ""
        strSQL = strSQL & " And month(c.Data)>=" & iMesI & " and month(c.Data)<=" & iMesF & " "
        strSQL = strSQL & " and u.NUMJANTES >'' " & sWhere & " "
        ' Unlike LerRegistosRecolha, this query limits the seller range through the @Com_I and
        ' @Com_F parameters.
        strSQL = strSQL & " and c.Vendedor>=@Com_I and c.Vendedor<=@Com_F "
        strSQL = strSQL & " order by c.Vendedor, Tipo, c.Data"

        Dim cDS As New Geral.AcessoDados
        cDS.ConectionString = Variaveis.mySession.ConnectionString.ToString()

        MDT = cDS.DataTable_Get(strSQL, New SqlClient.SqlParameter("@Com_I", sCom_I), New SqlClient.SqlParameter("@Com_F", sCom_F))
        cDS = Nothing

        Return MDT
    End Function

    Public Function LerGuias(ByVal iMesI As Int16, ByVal iMesF As Int16, ByVal iAno As String,
                                       ByVal sCom_I As String, ByVal sCom_F As String, ByVal sLike As String,
                                       sWhere As String) As DataTable

        '------------------------------------------------------------
        ' GUIAS DE RECOLHA 
        '------------------------------------------------------------
        Dim strSQL As String = String.Empty
        Dim MDT As DataTable

        ' Same guia SELECT as the second half of LerRegistosRecolha, with the same Doc, ComUnit
        ' and ComTotal rules.
        strSQL = strSQL & " Select c.Ano As AnoProc,month(c.Data) As MesProc,c.Vendedor As Vendedor,v.NOME As NomeVendedor ,2 As Tipo,c.VNUMDOC  As IdDoc,c.Data As Data,c.Terceiro As Cliente,replace(cl.Nome,'''','') As NomeCliente,0 as NoJantes, "
        strSQL = strSQL & " '' as TipoCom, "
        strSQL = strSQL & " Case l.Quant "
        strSQL = strSQL & " when 0 then "
        strSQL = strSQL & " (select top 1 concat(tpdocum,'/',NNumDoc,'/',Serie,'/',Ano) from DOCGCLIN as ll "
        strSQL = strSQL & " where ll.OrDoc = c.TpDoc And ll.orNum = c.NNUMDOC "
        strSQL = strSQL & " And ll.ORLIN = l.NUMLINHA "
        strSQL = strSQL & " And ll.ORSERIE =c.SERIE And ll.ORANO =c.Ano) "
        strSQL = strSQL & " Else '' end as Doc,v.COMISSAO as ComUnit,"
        strSQL = strSQL & " l.VALORO as Valor, round(l.VALORO * v.COMISSAO / 100, 2) as ComTotal"
        strSQL = strSQL & " From DOCGCCAB As c"
        strSQL = strSQL & " inner Join DOCGCLIN as l ON c.Ano=l.Ano And c.serie=l.SERIE And c.NNumdoc=l.NNUMDOC And c.Tpdoc=l.TPDOCUM "
        strSQL = strSQL & " inner Join U_ISI_DOCGCLIN as le ON l.Ano=le.Ano And l.SERIE =le.SERIE And l.NNUMDOC =le.NNUMDOC And l.Tpdocum=le.Tpdocum And l.NUMLINHA =le.NUMLINHA "
        strSQL = strSQL & " Left outer Join Clientes as cl ON cl.Codigo=c.Terceiro"
        strSQL = strSQL & " Left outer join VENDEDOR as v ON v.CODIGO =c.Vendedor"
        strSQL = strSQL & " where  " & " c.nvias<>-1 and c.serie<>'0' " & sWhere & " "
        strSQL = strSQL & " And c.ano=" & iAno & ""
        strSQL = strSQL & " And month(c.Data)>=" & iMesI & " And month(c.Data)<=" & iMesF & " "
        ' The seller range is parameter-bound and applies together with sWhere and the LIKE test
        ' below.
        strSQL = strSQL & " and c.Vendedor>=@Com_I and c.Vendedor<=@Com_F "
        strSQL = strSQL & " And "
        strSQL = strSQL & " (Select top 1 concat(tpdocum,'/',NNumDoc,'/',Serie,'/',Ano) from DOCGCLIN as ll"
        strSQL = strSQL & " where ll.OrDoc = c.TpDoc And ll.orNum = c.NNUMDOC "
        strSQL = strSQL & " And ll.ORLIN = l.NUMLINHA "
        strSQL = strSQL & " And ll.ORSERIE = c.SERIE And ll.ORANO = c.Ano) Like '" & sLike & "' "
        strSQL = strSQL & " order by c.Vendedor, Tipo, c.Data"

        Dim cDS As New Geral.AcessoDados
        cDS.ConectionString = Variaveis.mySession.ConnectionString.ToString()

        MDT = cDS.DataTable_Get(strSQL, New SqlClient.SqlParameter("@Com_I", sCom_I), New SqlClient.SqlParameter("@Com_F", sCom_F))
        cDS = Nothing

        Return MDT
    End Function

    Public Function GravaRegistoComiss(ByVal r As DataRow) As Boolean
        Dim strSQL As String = String.Empty
        Dim bRet As Boolean = False
        Dim Sql As New List(Of String)

        strSQL = "INSERT INTO [isi_COM_ComissoesCalculadas] "
        ' The row must have every column named in the VALUES list. Rows from LerRecolhas, LerGuias
        ' and LerRegistosRecolha do, with ComTotal stored as Comissao.
        strSQL = strSQL & " ([AnoProc],[MesProc],[Vendedor],[NomeVendedor],[Tipo],[IdDoc],[Data],[Cliente],[NomeCliente],[NoJantes],[TipoCom],[Doc],[ComUnit], "
        strSQL = strSQL & " [Valor],[Comissao])"
        ' The seller name has its quotes doubled because the queries leave it as stored. A null
        ' name from the seller left join becomes an empty string through ToString.
        strSQL = strSQL & " VALUES (" & r("AnoProc") & "," & r("MesProc") & ",'" & r("Vendedor") & "','" & Replace(r("NomeVendedor").ToString, "'", "''") & "'," & r("Tipo") & ",'" & r("IdDoc") & "','" & Format(r("Data"), "yyyy-MM-dd") & "', "
        ' NoJantes, ComUnit and Valor go through the same comma-to-point Replace as the Decimal
        ' values in GravaTabela.
        strSQL = strSQL & " '" & r("Cliente") & "','" & r("NomeCliente") & "','" & Replace(r("NoJantes"), ",", ".") & "','" & r("TipoCom") & "' , '" & r("Doc") & "','" & Replace(r("ComUnit"), ",", ".") & "', "
        strSQL = strSQL & " '" & Replace(r("Valor"), ",", ".") & "', '" & Replace(r("ComTotal"), ",", ".") & "' "
        strSQL = strSQL & " ) "
        Sql.Add(strSQL)

        Dim cDS As New Geral.AcessoDados
        cDS.ConectionString = Variaveis.mySession.ConnectionString.ToString()

        bRet = cDS.ExecutaSqlEmTransacao(Sql)
        cDS = Nothing

        Return bRet
    End Function

    Public Function LerLinhas(ByVal sTpDoc As String, ByVal iAno As Int16, ByVal sSerie As String,
                                   ByVal lNoDoc As Long) As DataTable
        '--------------------------------------------------------------------------------------
        '   LER AS LINHAS DE CADA GUIA 
        '--------------------------------------------------------------------------------------
        Dim strSQL As String = String.Empty
        Dim MDT As DataTable

        ' coalesce turns a null sum into 0. Grouping by the origin columns gives one total per
        ' origin document referenced by this document's lines.
        strSQL = " Select coalesce(sum(Valor),0) as TotValor,OrDoc,OrSerie,orNum,OrAno From DocGCLin as l "
        strSQL = strSQL & " where l.Tpdocum ='" & sTpDoc & "' and l.NNumdoc=" & lNoDoc & " and l.Serie='" & sSerie & "' and l.Ano=" & iAno & " "
        ' "Artigo > ''" keeps only lines with an item code, so lines without an article do not add
        ' to the totals.
        strSQL = strSQL & " and l.Artigo>'' group by OrDoc,OrSerie,OrNum,OrAno"

        Dim cDS As New Geral.AcessoDados
        cDS.ConectionString = Variaveis.mySession.ConnectionString.ToString()

        MDT = cDS.DataTable_Get(strSQL)
        cDS = Nothing
        Return MDT
    End Function

    Public Function GravaRegistoComissRecibos(ByVal iAno As Int16, iMes As Int16, ByVal sComercial As String, sNomeVendedor As String, ByVal sIdDoc As String, ByVal dData As Date, ByVal sCliente As String, ByVal sNomeCliente As String,
                                        ByVal dJantes As Decimal, ByVal sDoc As String, ByVal dComUnit As Decimal, ByVal dValor As Decimal, ByVal dComissao As Decimal) As Boolean
        Dim strSQL As String = String.Empty
        Dim bRet As Boolean = False
        Dim Sql As New List(Of String)

        strSQL = "INSERT INTO [isi_COM_ComissoesCalculadas] "
        strSQL = strSQL & " ([AnoProc],[MesProc],[Vendedor],[NomeVendedor],[Tipo],[IdDoc],[Data],[Cliente],[NomeCliente],[NoJantes],[TipoCom],[Doc],[ComUnit], "
        strSQL = strSQL & " [Valor],[Comissao])"
        ' Receipt-based rows are always written with Tipo 2 and an empty TipoCom, matching the
        ' guia layout read by the other methods.
        strSQL = strSQL & " VALUES (" & iAno & "," & iMes & ",'" & sComercial & "','" & Replace(sNomeVendedor, "'", "''") & "',2,'" & sIdDoc & "', "

        ' The string is converted to a Date for the comparison, and a match is treated as "no
        ' date", so the Data column is written as SQL Null.
        If dData = "01-01-1900" Then
            strSQL = strSQL & " Null ,"
        Else
            strSQL = strSQL & "'" & Format(dData, "yyyy-MM-dd") & "', "
        End If
        ' The client name is inserted as given. Only the seller name has its quotes doubled in
        ' this method.
        strSQL = strSQL & " '" & sCliente & "','" & sNomeCliente & "','" & Replace(dJantes, ",", ".") & "','' , '" & sDoc & "','" & Replace(dComUnit, ",", ".") & "', "
        strSQL = strSQL & " '" & Replace(dValor, ",", ".") & "', '" & Replace(dComissao, ",", ".") & "' "
        strSQL = strSQL & " ) "
        Sql.Add(strSQL)

        Dim cDS As New Geral.AcessoDados
        cDS.ConectionString = Variaveis.mySession.ConnectionString.ToString()

        ' As in the other write methods, the single INSERT runs through ExecutaSqlEmTransacao, and
        ' its Boolean is the method's result.
        bRet = cDS.ExecutaSqlEmTransacao(Sql)
        cDS = Nothing


        Return bRet
    End Function

End Class
