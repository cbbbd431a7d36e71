' Builds the ordered list of SQL scripts that create a new ERP database, each wrapped in a
' QuerySQL whose Query holds the text. CarregaSQLNewDataBase is the entry point: it puts the table
' script read from an embedded resource first, then the functions, then the views, so each object
' is created after what it reads. The view builder is Friend, so other code in the assembly can
' get the views alone; it adds the model views and the supplier views from sibling methods around
' its own two. No state is shared, since every call builds fresh lists.
Namespace Scripts_ERP
Partial Class SQLsNewDataBase

    ''' <summary>
    ''' The table script is added first, then the functions and last the views, so functions and views
    ''' are created only after the tables they read and views after the functions they call.
    ''' </summary>
    Public Function CarregaSQLNewDataBase() As List(Of Entidades.QuerySQL)
        Dim list As New List(Of Entidades.QuerySQL)
        Dim liTemp As New List(Of Entidades.QuerySQL)
        Dim query As Entidades.QuerySQL

        ' The whole resource text becomes one entry, however many statements it holds, and it
        ' stays first so the later functions and views find their tables.
        query = New Entidades.QuerySQL
        query.Query = CarregaSQLNewDataBaseTable().ToString
        list.Add(query)

        ' The order inside the function list also matters, because the company-list function at
        ' the end calls FUN_SplitString, which is built before it.
        liTemp = CarregaSQLNewDataBaseFunction()
        For Each it In liTemp
            list.Add(it)
        Next

        liTemp = CarregaSQLNewDataBaseView()
        For Each it In liTemp
            list.Add(it)
        Next

        Return list
    End Function

    ''' <summary>
    ''' The base tables of a new ERP database (SQLsNewDataBase.sql, a resource of this library): the
    ''' tables and columns the ERP's model maps, keyed as it keys them, with the tables and columns
    ''' the seed data (SQLsNewDataBaseDados), the default values and the menus write and the Fusion
    ''' routine's query reads; no foreign keys. The tables the updater fills with keys of its own
    ''' (settings, seed data, menus, NCM) take them as given.
    ''' </summary>
    Private Function CarregaSQLNewDataBaseTable() As System.Text.StringBuilder
        ' GetManifestResourceStream returns Nothing when the name does not match a manifest name
        ' exactly, and the StreamReader constructor then throws. Using disposes the reader and its
        ' stream even though the method returns inside the block.
        Using Leitor As New IO.StreamReader(GetType(SQLsNewDataBase).Assembly.GetManifestResourceStream("SQLsNewDataBase.sql"))
            Return New System.Text.StringBuilder(Leitor.ReadToEnd())
        End Using
    End Function

    Friend Function CarregaSQLNewDataBaseView() As List(Of Entidades.QuerySQL)
        Dim list As New List(Of Entidades.QuerySQL)
        Dim query As Entidades.QuerySQL

        Dim strSQL As String

        ' The model views go in before the two views below, and the supplier views go in after
        ' them, so any dependency between these groups must follow that order.
        list.AddRange(CarregaSQLNewDataBaseViewModelo())

        ' Prazo medio is the average term in days, weighted by title value: for a note worth 1000
        ' with titles of 400 at 30 days and 600 at 60 days, (12000 + 36000) / 1000 gives 48. The
        ' inner join drops notes without titles, and the filter on ValorContabil > 0 keeps the
        ' division from hitting zero.
        strSQL = " Create VIEW [dbo].[V_NotasPrazoMedio] as "
        strSQL &= " select nt.cod, nt.valorcontabil as Valor, sum(tit.valor * DATEDIFF(D,tit.dataemissao, tit.DataVencimento)) / nt.valorcontabil as PrazoMedio  "
        strSQL &= " from TAB_Notas nt "
        strSQL &= " inner join TAB_FinanceiroTitulos tit on tit.CodNotas = nt.Cod "
        strSQL &= " where nt.ValorContabil > 0 "
        strSQL &= " group by nt.Cod,nt.ValorContabil "

        query = New Entidades.QuerySQL
        query.Query = strSQL
        list.Add(query)

        ' SCHEMABINDING needs every table named with its schema, hence the dbo. prefixes below.
        ' Once the view exists, the referenced columns cannot be altered or dropped unless the
        ' view is dropped first.
        strSQL = " Create VIEW V_Notas WITH SCHEMABINDING as "
        strSQL &= " Select "
        strSQL &= " nt.Tipo, "
        strSQL &= " nt.Cod as CodNotas, "
        strSQL &= " it.Cod as CodNotasItens, "
        strSQL &= " nt.codEmpresas,"
        strSQL &= " emp.descricao as Empresa,"
        strSQL &= " nt.dataemissao,"
        strSQL &= " nt.NumeroNota,"
        strSQL &= " nt.CodClientes,"
        strSQL &= " cli.Descricao as Cliente,"
        strSQL &= " nt.CodCidades,"
        strSQL &= " cid.Descricao as Cidade,"
        strSQL &= " cid.Estado as Estado,"
        strSQL &= " nt.CodVendedor,"
        strSQL &= " fun.Descricao as Vendedor,"
        strSQL &= " nt.CodVendedorAuxiliar,"
        strSQL &= " aux.Descricao as VendedorAuxiliar,"
        strSQL &= " it.CodProdutos,"
        strSQL &= " prod.Descricao as Produto,"
        strSQL &= " prod.CodProdutosGrupos,"
        strSQL &= " prod.PesoLiquido as PesoLiquidoProduto,"
        strSQL &= " prod.PesoBruto as PesoBrutoProduto,"
        strSQL &= " prod.CodCategorias,"
        strSQL &= " it.CodProdutosKitPai,"
        strSQL &= " gr.Nivel as NivelGrupo,"
        strSQL &= " nt.CodNaturezaOperacao,"
        strSQL &= " nat.Descricao as Natureza,"
        strSQL &= " nat.VendaMercadorias,"
        strSQL &= " nat.CompraMercadorias,"
        strSQL &= " nat.DevolucaoNotaOrigem,"
        strSQL &= " nat.PrestacaoServicos,"
        strSQL &= " nat.AquisicaoServicos,"
        strSQL &= " it.QuantidadeLiquida,"
        strSQL &= " it.CodCulturas,"
        ' Spreads the item's extras (expenses, freight, ST, IPI and surcharge, less discount) over
        ' its net quantity, adds the unit value and multiplies back. With unit 10, quantity 5,
        ' freight 5 and discount 3, it gives (2/5 + 10) * 5 = 52. A zero or NULL quantity makes
        ' NULLIF yield NULL, so the value comes out 0.
        strSQL &= " case nat.DevolucaoNotaOrigem when 0 then"
        strSQL &= " (ISNULL((ISNULL(it.ValorDespesas,0) + isnull(it.ValorFrete,0) + isnull(it.ValorSubstituicaoTributaria,0) + isnull(it.ValorIPI,0) + isnull(it.ValorAcrescimo,0) - isnull(it.ValorDesconto,0)) / NULLIF(it.QuantidadeLiquida, 0), 0) + isnull(it.ValorUnitario,0)) * isnull(it.QuantidadeLiquida, 0) "
        strSQL &= " else"
        strSQL &= " 0"
        strSQL &= " end Valor,"
        ' The same amount lands here only for return natures, so each line feeds either Valor or
        ' ValorDevolucao. If DevolucaoNotaOrigem is NULL, neither case matches and both are 0.
        strSQL &= " case nat.DevolucaoNotaOrigem when 1 then"
        strSQL &= "   (ISNULL((ISNULL(it.ValorDespesas,0) + isnull(it.ValorFrete,0) + isnull(it.ValorSubstituicaoTributaria,0) + isnull(it.ValorIPI,0) + isnull(it.ValorAcrescimo,0) - isnull(it.ValorDesconto,0)) / NULLIF(it.QuantidadeLiquida, 0), 0) + isnull(it.ValorUnitario,0)) * isnull(it.QuantidadeLiquida, 0)"
        strSQL &= " else"
        strSQL &= "   0"
        strSQL &= " end ValorDevolucao,"
        ' Cost is counted only for sales and returns, so purchase and service lines carry zero
        ' cost and zero commercial value.
        strSQL &= " case nat.VendaMercadorias when 1 then "
        strSQL &= "   ISNULL(it.QuantidadeLiquida,0) * ISNULL(it.ValorCustoMedio,0)"
        strSQL &= " else"
        strSQL &= "   0"
        strSQL &= " end CustoMedio,"
        strSQL &= " case nat.DevolucaoNotaOrigem when 1 then "
        strSQL &= "   ISNULL(it.QuantidadeLiquida,0) * ISNULL(it.ValorCustoMedio,0)"
        strSQL &= " else"
        strSQL &= "   0"
        strSQL &= " end CustoMedioDevolucao,"
        strSQL &= " case nat.VendaMercadorias when 1 then "
        strSQL &= "   ISNULL(it.QuantidadeLiquida,0) * ISNULL(it.ValorMedioComercial,0)"
        strSQL &= " else"
        strSQL &= "   0"
        strSQL &= " end ValorMedioComercial,"
        strSQL &= " case nat.DevolucaoNotaOrigem when 1 then "
        strSQL &= "   ISNULL(it.QuantidadeLiquida,0) * ISNULL(it.ValorMedioComercial,0)"
        strSQL &= " else"
        strSQL &= "   0"
        strSQL &= " end ValorMedioComercialDevolucao,"
        ' The tax and financial discount columns come out as stored, without the sale-or-return
        ' split applied to the values above.
        strSQL &= " it.ValorTotalDescontoFinanceiro, it.ValorICM, it.ValorICMSSN, it.ValorPis, it.ValorCofins, it.ValorISSQN, it.ValorIRRF, it.ValorINSS, it.ValorCSLL,"
        strSQL &= " it.ValorDiferencialAliquota, it.ValorFCP, it.ValorFCPICMS"
        ' Every join but the auxiliary salesperson's is inner, so a line whose invoice lacks a
        ' salesperson, client, city or other lookup row is left out.
        strSQL &= " FROM dbo.TAB_Notas nt "
        strSQL &= " INNER JOIN dbo.TAB_NotasItens it on it.codNotas = nt.cod "
        strSQL &= " INNER JOIN dbo.TAB_NaturezaOperacao nat on nat.Cod = nt.CodNaturezaOperacao"
        strSQL &= " INNER JOIN dbo.TAB_Produtos prod on prod.Cod = it.CodProdutos"
        strSQL &= " INNER JOIN dbo.TAB_ProdutosGrupos gr on gr.Cod = prod.CodProdutosGrupos"
        strSQL &= " INNER JOIN dbo.TAB_Empresas emp on emp.Cod = nt.CodEmpresas"
        strSQL &= " INNER JOIN dbo.TAB_Funcionarios fun on fun.cod = nt.codVendedor"
        strSQL &= " LEFT JOIN dbo.TAB_Funcionarios aux on aux.cod = nt.CodVendedorAuxiliar"
        strSQL &= " INNER JOIN dbo.TAB_Clientes cli on cli.cod = nt.CodClientes"
        strSQL &= " INNER JOIN dbo.TAB_Cidades cid on cid.Cod = nt.CodCidades"
        ' Only sales, services, purchases and returns enter the view; natures with none of these
        ' flags set are left out.
        strSQL &= " where (nat.VendaMercadorias = 1 or nat.PrestacaoServicos = 1 or nat.CompraMercadorias =1 or nat.DevolucaoNotaOrigem = 1) "
        ' Only notes whose situacao is 'N' are kept.
        strSQL &= " and nt.situacao = 'N' "

        query = New Entidades.QuerySQL
        query.Query = strSQL
        list.Add(query)

        list.AddRange(CarregaSQLNewDataBaseViewFornecedores())

        Return list
    End Function

    Private Function CarregaSQLNewDataBaseFunction() As List(Of Entidades.QuerySQL)
        Dim list As New List(Of Entidades.QuerySQL)
        Dim query As Entidades.QuerySQL

        Dim strSQL As String
        ' Returns the title's own chart account when it is above 0; otherwise the account comes
        ' from its document type. A 'P' entry maps to 'D' and any other entry to 'C', and that
        ' letter is compared with Tipo1.
        strSQL = " CREATE function [dbo].[FUN_PegaContaTitulo](@CodFinanceiroTitulo int) "
        strSQL &= " returns int "
        strSQL &= " as "
        strSQL &= " begin "
        strSQL &= " declare @CodPlanoContas int "
        strSQL &= " declare @CodTipoDocumento int "
        strSQL &= " declare @TipoLancamento varchar(1) "
        strSQL &= " declare @Tipo1 varchar(1) "
        strSQL &= " declare @CodPlanoContas1 int "
        strSQL &= " declare @CodPlanoContas1CP int "
        strSQL &= " declare @TipoLanc varchar(1) "
        strSQL &= "  "
        ' If the title or its document type is missing, the variables stay NULL. The checks then
        ' fall through to the CP branch, so the function returns NULL rather than 0.
        strSQL &= " 	select @CodPlanoContas = ISNULL(tit.codPlanoContas,0), "
        strSQL &= " 		   @CodTipoDocumento = tit.CodFinanceiroTipoDocumentos, "
        strSQL &= " 		   @TipoLancamento = tp.TipoLancamento, "
        strSQL &= " 		   @Tipo1 = tp.Tipo1, "
        strSQL &= " 		   @CodPlanoContas1 = tp.CodPlanoContas1, "
        strSQL &= " 		   @CodPlanoContas1CP = tp.CodPlanoContas1CP "
        strSQL &= " 		   		    "
        strSQL &= " 	from TAB_FinanceiroTitulos tit "
        strSQL &= " 	INNER join TAB_FinanceiroTipoDocumentos tp on tp.Cod = tit.CodFinanceiroTipoDocumentos   "
        strSQL &= " 	where tit.Cod = @CodFinanceiroTitulo "
        strSQL &= " 	 "
        strSQL &= " 	if (@CodPlanoContas > 0) return @codPlanoContas "
        strSQL &= " 	 "
        ' For example, TipoLancamento 'P' with Tipo1 'D' returns CodPlanoContas1, and
        ' TipoLancamento 'R' with Tipo1 'D' returns CodPlanoContas1CP. A NULL TipoLancamento also
        ' takes the 'C' path.
        strSQL &= " 	if (@TipoLancamento='P')  "
        strSQL &= " 		Set @TipoLanc = 'D' "
        strSQL &= " 	else "
        strSQL &= " 		Set @TipoLanc = 'C' "
        strSQL &= " 	 "
        strSQL &= " 	if(@TipoLanc = @Tipo1) "
        strSQL &= " 		return @CodPlanoContas1 "
        strSQL &= " 	else "
        strSQL &= " 		return @CodPlanoContas1CP "
        strSQL &= " 		 "
        strSQL &= " 	return 0 "
        strSQL &= " 	 "
        strSQL &= " end "

        query = New Entidades.QuerySQL
        query.Query = strSQL
        list.Add(query)

        ' Applies the same letter rule as the title function, straight from a document type,
        ' without the title's own account taking precedence.
        strSQL = " CREATE function [dbo].[FUN_PegaContaTipoDoc](@CodTipoDocumento int) "
        strSQL &= " returns int "
        strSQL &= " as "
        strSQL &= " begin "
        strSQL &= " declare @CodPlanoContas int "
        strSQL &= " declare @TipoLancamento varchar(1) "
        strSQL &= " declare @Tipo1 varchar(1) "
        strSQL &= " declare @CodPlanoContas1 int "
        strSQL &= " declare @CodPlanoContas1CP int "
        strSQL &= " declare @TipoLanc varchar(1) "
        strSQL &= "  "
        strSQL &= " 	select @TipoLancamento = tp.TipoLancamento, "
        strSQL &= " 		   @Tipo1 = tp.Tipo1, "
        strSQL &= " 		   @CodPlanoContas1 = tp.CodPlanoContas1, "
        strSQL &= " 		   @CodPlanoContas1CP = tp.CodPlanoContas1CP "
        strSQL &= " 		   		    "
        strSQL &= " 	from TAB_FinanceiroTipoDocumentos tp  "
        strSQL &= " 	where tp.Cod = @CodTipoDocumento "
        strSQL &= " 	 "
        strSQL &= " 	if (@TipoLancamento='P')  "
        strSQL &= " 		Set @TipoLanc = 'D' "
        strSQL &= " 	else "
        strSQL &= " 		Set @TipoLanc = 'C' "
        strSQL &= " 	 "
        strSQL &= " 	if(@TipoLanc = @Tipo1) "
        strSQL &= " 		return @CodPlanoContas1 "
        strSQL &= " 	else "
        strSQL &= " 		return @CodPlanoContas1CP "
        strSQL &= " 	return 0 "
        strSQL &= " 	 "
        strSQL &= " end "

        query = New Entidades.QuerySQL
        query.Query = strSQL
        list.Add(query)

        ' Returns every descendant of a group, at any depth, plus the group itself. The
        ' codGrupoPai column always holds the requested code, not each row's direct parent. For
        ' group 5 with child 8, whose child is 12, the result is (8,5), (12,5) and (5,5).
        strSQL = " CREATE function [dbo].[FUN_GruposFilhos](@CodProdutosGrupos int) "
        strSQL &= " returns @Retorno table (cod int, codGrupoPai int) "
        strSQL &= " as "
        strSQL &= " BEGIN "
        strSQL &= "  "
        strSQL &= " 	WITH GruposFilhos(cod, codGrupoPai) AS  "
        strSQL &= " 	(  "
        strSQL &= " 		SELECT cod, @CodProdutosGrupos "
        strSQL &= " 		FROM TAB_ProdutosGrupos  "
        ' ISNULL makes a request for 0 start from the root groups, whose parent is NULL, so 0
        ' returns the whole tree plus the row (0,0).
        strSQL &= " 		WHERE isnull(CodGrupoPai,0) = @CodProdutosGrupos "
        strSQL &= " 		UNION ALL  "
        ' The recursion stops when no more children are found. Under the default recursion limit
        ' of 100, a deeper chain, or a parent loop, makes the query fail.
        strSQL &= " 		SELECT e.cod, @CodProdutosGrupos "
        strSQL &= " 		FROM TAB_produtosGrupos e INNER JOIN GruposFilhos m   "
        strSQL &= " 		ON e.CodGrupoPai = m.cod "
        strSQL &= " 	) "
        strSQL &= " 		 "
        strSQL &= " 	insert into @Retorno "
        strSQL &= " 	select cod, codGrupoPai from GruposFilhos "
        ' UNION, not UNION ALL, drops duplicate rows, including a second (code, code) row for the
        ' group itself.
        strSQL &= " 	union "
        strSQL &= " 	select @CodProdutosGrupos, @CodProdutosGrupos "
        strSQL &= " 	 "
        strSQL &= " 	return "
        strSQL &= " 	 "
        strSQL &= " 	END "

        query = New Entidades.QuerySQL
        query.Query = strSQL
        list.Add(query)

        ' The client's e-mails of one kind (TipoEmail) joined by ";", empty when there is none.
        strSQL = " CREATE function [dbo].[FUN_EmailCliente](@CodClientes int, @Tipo int) "
        strSQL &= " returns varchar(max) "
        strSQL &= " as "
        strSQL &= " begin "
        ' FOR XML PATH('') concatenates the ';'-prefixed addresses into one string, and STUFF
        ' removes the first character, the leading ';'. With no matching rows the result is NULL,
        ' which ISNULL turns into ''.
        strSQL &= " 	return isnull(stuff((select ';' + Email from TAB_ClientesEmail "
        strSQL &= " 		where CodClientes = @CodClientes and Tipo = @Tipo and isnull(Email, '') <> '' for xml path('')), 1, 1, ''), '') "
        strSQL &= " end "

        query = New Entidades.QuerySQL
        query.Query = strSQL
        list.Add(query)

        ' The parts of a text between the separators, trimmed, as the rows of column Cod; an empty
        ' part gives no row. For example, ('1, 3,', ',') gives 1 and 3.
        strSQL = " CREATE function [dbo].[FUN_SplitString](@Texto varchar(max), @Separador varchar(10)) "
        strSQL &= " returns @Retorno table (Cod varchar(max)) "
        strSQL &= " as "
        strSQL &= " begin "
        strSQL &= " 	declare @Posicao int "
        ' LEN ignores trailing spaces, so a remainder made only of spaces ends the loop without
        ' adding a row. For example, 'a;;b' with ';' gives a and b.
        strSQL &= " 	while len(isnull(@Texto, '')) > 0 "
        strSQL &= " 	begin "
        strSQL &= " 		set @Posicao = charindex(@Separador, @Texto) "
        ' With no separator left, the rest of the text is treated as the last part.
        strSQL &= " 		if @Posicao = 0 set @Posicao = len(@Texto) + 1 "
        strSQL &= " 		if ltrim(rtrim(left(@Texto, @Posicao - 1))) <> '' "
        strSQL &= " 			insert into @Retorno (Cod) values (ltrim(rtrim(left(@Texto, @Posicao - 1)))) "
        ' Skips the part and the whole separator, whatever its length, so multi-character
        ' separators work.
        strSQL &= " 		set @Texto = substring(@Texto, @Posicao + len(@Separador), len(@Texto)) "
        strSQL &= " 	end "
        strSQL &= " 	return "
        strSQL &= " end "

        query = New Entidades.QuerySQL
        query.Query = strSQL
        list.Add(query)

        ' The digits of a text, in their order ('(54) 3311-2200' gives '5433112200'); NULL stays NULL.
        strSQL = " CREATE function [dbo].[FUN_SomenteNumeros](@Texto varchar(max)) "
        strSQL &= " returns varchar(max) "
        strSQL &= " as "
        strSQL &= " begin "
        strSQL &= " 	declare @Retorno varchar(max) "
        strSQL &= " 	declare @Posicao int "
        ' An empty text gives '' because the loop never runs.
        strSQL &= " 	if @Texto is null return null "
        strSQL &= " 	set @Retorno = '' "
        strSQL &= " 	set @Posicao = 1 "
        strSQL &= " 	while @Posicao <= len(@Texto) "
        strSQL &= " 	begin "
        strSQL &= " 		if substring(@Texto, @Posicao, 1) between '0' and '9' set @Retorno = @Retorno + substring(@Texto, @Posicao, 1) "
        strSQL &= " 		set @Posicao = @Posicao + 1 "
        strSQL &= " 	end "
        strSQL &= " 	return @Retorno "
        strSQL &= " end "

        query = New Entidades.QuerySQL
        query.Query = strSQL
        list.Add(query)

        ' The companies in Corteva's integration: those listed in the general settings'
        ' EmpresasIntegracaoCorteva (codes separated by commas), or every company when it is NULL.
        strSQL = " CREATE function [corteva].[FUN_EmpresasIntegracaoCorteva]() "
        strSQL &= " returns @Retorno table (Cod int) "
        strSQL &= " as "
        strSQL &= " begin "
        strSQL &= " 	declare @EmpresasIntegracao varchar(max) "
        ' With no settings row, the value is NULL as well, so every company is returned.
        strSQL &= " 	set @EmpresasIntegracao = (select top 1 EmpresasIntegracaoCorteva from dbo.TAB_ConfiguradorGeral) "
        strSQL &= " 	insert into @Retorno (Cod) "
        strSQL &= " 	select Cod from dbo.TAB_Empresas where @EmpresasIntegracao is null "
        strSQL &= " 	union all "
        ' A non-NULL setting returns only the listed codes, so an empty string returns no
        ' companies. Each text part is converted to int on insert into Cod.
        strSQL &= " 	select Cod from dbo.FUN_SplitString(@EmpresasIntegracao, ',') "
        strSQL &= " 	return "
        strSQL &= " end "

        query = New Entidades.QuerySQL
        query.Query = strSQL
        list.Add(query)

        Return list
    End Function

End Class
End Namespace
