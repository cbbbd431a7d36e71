' Builds the ordered list of SQL Server trigger scripts that copy item changes from
' TAB_OrdensServicosNewProdutos and TAB_PreVendaItens into the shared log table paf.TAB_DavLogs.
' RetornaQuerySQL assembles eight scripts as strings. The first four are CREATE TRIGGER
' statements. The last four are ALTER TRIGGER statements that redefine the same four triggers,
' adding a CodUsuarios column and, for updates, a branch that re-links earlier log rows instead of
' logging. CarregaQuerySQL is the public entry; it wraps each script in a QuerySQL whose Cod is
' its 1-based position. Because ALTER TRIGGER fails on a trigger that does not exist yet, the list
' order is part of the contract.
Imports AtualizacaoDataBase.Entidades
Namespace Scripts_ERP
''' <summary>
''' Holds no state, so every call rebuilds the same scripts from scratch and returns an identical
''' list.
''' </summary>
Class SQLsTabelasPAF

    ''' <summary>
    ''' Returns the scripts as plain strings in the order they must run. Each entry is a separate
    ''' batch because SQL Server requires CREATE TRIGGER and ALTER TRIGGER to be the first statement
    ''' of a batch, so the scripts cannot be merged into one string.
    ''' </summary>
    Private Function RetornaQuerySQL() As ArrayList
        Dim listaSQL As New ArrayList

        ' Insert/delete trigger for service-order items. The affected rows are read from the
        ' inserted or deleted pseudo-table, and one log row is written per affected item, tagged
        ' with TipoDAV 1.
        Dim SQL As String = "  CREATE TRIGGER TRG_GravaLogInsertDeleteDAV_TAB_OrdensServicosNewProdutos ON TAB_OrdensServicosNewProdutos AFTER INSERT, DELETE AS " & vbCrLf
        SQL &= " BEGIN " & vbCrLf
        SQL &= " 	DECLARE @tipoAlteracao CHAR(1) " & vbCrLf
        ' An AFTER INSERT, DELETE trigger sees rows in only one pseudo-table per statement, so
        ' testing inserted first and deleted second picks 'I' or 'E'. A statement that touches
        ' zero rows still fires the trigger; both tables are empty, the value is NULL, and neither
        ' IF below matches, so nothing is logged.
        SQL &= " 	SET @tipoAlteracao = CASE WHEN EXISTS(SELECT * FROM inserted) THEN 'I' " & vbCrLf
        SQL &= " 							  WHEN EXISTS(SELECT * FROM deleted) THEN 'E' " & vbCrLf
        SQL &= " 							  ELSE NULL END " & vbCrLf
        SQL &= " 	IF @tipoAlteracao = 'E' " & vbCrLf
        SQL &= " 		INSERT INTO paf.TAB_DavLogs (DataHora, CodDAV, TipoDAV, CodProdutos, Descricao, Quantidade, ValorUnitario, ValorDesconto, ValorAcrescimo, ValorTotal, TipoAlteracao) " & vbCrLf
        ' The INSERT column list is matched by position, so the alias DataHoraAlteracao does not
        ' have to equal DataHora. GETDATE() stamps the server's local time when the trigger runs.
        SQL &= " 		SELECT GETDATE() as DataHoraAlteracao, " & vbCrLf
        SQL &= " 		d.CodOrdensServicosNew as CodDAV, " & vbCrLf
        SQL &= " 		1 as TipoDAV, " & vbCrLf
        SQL &= " 		d.CodProdutos, " & vbCrLf
        ' A description stored on the item row wins. The product's catalogue description fills in
        ' only when the item's own description is NULL.
        SQL &= " 		isnull(d.DescricaoProdutos, prod.Descricao) as Descricao, " & vbCrLf
        SQL &= " 		d.Quantidade, " & vbCrLf
        SQL &= " 		d.ValorUnidade, " & vbCrLf
        ' The difference between the stored total and unit price times quantity splits into a
        ' discount or a surcharge. With ValorUnidade 10, Quantidade 3 and ValorTotal 27, the
        ' difference is -3, so ValorDesconto is 3. When the total equals the product, both values
        ' are 0.0.
        SQL &= " 		CASE WHEN (d.ValorTotal - (d.ValorUnidade * d.Quantidade)) < 0 THEN ABS(d.ValorTotal - (d.ValorUnidade * d.Quantidade)) " & vbCrLf
        SQL &= " 			 ELSE 0.0 " & vbCrLf
        SQL &= " 		END as ValorDesconto, " & vbCrLf
        ' This is the mirror of the discount case. With ValorUnidade 10, Quantidade 3 and
        ' ValorTotal 33, the difference is +3, so ValorAcrescimo is 3 and ValorDesconto is 0.0.
        SQL &= " 		CASE WHEN (d.ValorTotal - (d.ValorUnidade * d.Quantidade)) > 0 THEN d.ValorTotal - (d.ValorUnidade * d.Quantidade) " & vbCrLf
        SQL &= " 			 ELSE 0.0 " & vbCrLf
        SQL &= " 		END as ValorAcrescimo, " & vbCrLf
        SQL &= " 		d.ValorTotal, " & vbCrLf
        SQL &= " 		@tipoAlteracao " & vbCrLf
        SQL &= " 		FROM deleted d " & vbCrLf
        ' The inner join means an item whose CodProdutos has no matching TAB_Produtos.Cod produces
        ' no log row at all.
        SQL &= " 		INNER JOIN TAB_Produtos prod on d.CodProdutos = prod.Cod " & vbCrLf
        ' The insert branch has the same shape as the delete branch, but it reads the new rows
        ' from inserted.
        SQL &= " 	IF @tipoAlteracao = 'I' " & vbCrLf
        SQL &= " 		INSERT INTO paf.TAB_DavLogs (DataHora, CodDAV, TipoDAV, CodProdutos, Descricao, Quantidade, ValorUnitario, ValorDesconto, ValorAcrescimo, ValorTotal, TipoAlteracao) " & vbCrLf
        SQL &= " 		SELECT GETDATE() as DataHoraAlteracao, " & vbCrLf
        SQL &= " 		i.CodOrdensServicosNew as CodDAV, " & vbCrLf
        SQL &= " 		1 as TipoDAV, " & vbCrLf
        SQL &= " 		i.CodProdutos, " & vbCrLf
        SQL &= " 		isnull(i.DescricaoProdutos, prod.Descricao) as Descricao, " & vbCrLf
        SQL &= " 		i.Quantidade, " & vbCrLf
        SQL &= " 		i.ValorUnidade, " & vbCrLf
        SQL &= " 		CASE WHEN (i.ValorTotal - (i.ValorUnidade * i.Quantidade)) < 0 THEN ABS(i.ValorTotal - (i.ValorUnidade * i.Quantidade)) " & vbCrLf
        SQL &= " 			 ELSE 0.0 " & vbCrLf
        SQL &= " 		END as ValorDesconto, " & vbCrLf
        SQL &= " 		CASE WHEN (i.ValorTotal - (i.ValorUnidade * i.Quantidade)) > 0 THEN i.ValorTotal - (i.ValorUnidade * i.Quantidade) " & vbCrLf
        SQL &= " 			 ELSE 0.0 " & vbCrLf
        SQL &= " 		END as ValorAcrescimo, " & vbCrLf
        SQL &= " 		i.ValorTotal, " & vbCrLf
        SQL &= " 		@tipoAlteracao " & vbCrLf
        SQL &= " 		FROM inserted i " & vbCrLf
        SQL &= " 		INNER JOIN TAB_Produtos prod on i.CodProdutos = prod.Cod " & vbCrLf
        SQL &= " END; " & vbCrLf
        listaSQL.Add(SQL)

        ' Update trigger for service-order items. UPDATE(col) is true whenever the column appears
        ' in the SET list, even if its value does not change. An UPDATE that sets only other
        ' columns writes nothing. The values logged come from deleted, so they record the row as
        ' it was before the change.
        SQL = "  CREATE TRIGGER TRG_GravaLogUpdateDAV_TAB_OrdensServicosNewProdutos ON TAB_OrdensServicosNewProdutos AFTER UPDATE AS " & vbCrLf
        SQL &= " IF UPDATE(CodProdutos) OR UPDATE(DescricaoProdutos) OR UPDATE(Quantidade) OR UPDATE(ValorUnidade) OR UPDATE(ValorTotal) " & vbCrLf
        SQL &= " BEGIN " & vbCrLf
        SQL &= " 	INSERT INTO paf.TAB_DavLogs (DataHora, CodDAV, TipoDAV, CodProdutos, Descricao, Quantidade, ValorUnitario, ValorDesconto, ValorAcrescimo, ValorTotal, TipoAlteracao) " & vbCrLf
        SQL &= " 	SELECT GETDATE() as DataHoraAlteracao, " & vbCrLf
        SQL &= " 	d.CodOrdensServicosNew as CodDAV, " & vbCrLf
        SQL &= " 	1 as TipoDAV, " & vbCrLf
        SQL &= " 	d.CodProdutos, " & vbCrLf
        SQL &= " 	isnull(d.DescricaoProdutos, prod.Descricao) as Descricao, " & vbCrLf
        SQL &= " 	d.Quantidade, " & vbCrLf
        SQL &= " 	d.ValorUnidade, " & vbCrLf
        SQL &= " 	CASE WHEN (d.ValorTotal - (d.ValorUnidade * d.Quantidade)) < 0 THEN ABS(d.ValorTotal - (d.ValorUnidade * d.Quantidade)) " & vbCrLf
        SQL &= " 		ELSE 0.0 " & vbCrLf
        SQL &= " 	END as ValorDesconto, " & vbCrLf
        SQL &= " 	CASE WHEN (d.ValorTotal - (d.ValorUnidade * d.Quantidade)) > 0 THEN d.ValorTotal - (d.ValorUnidade * d.Quantidade) " & vbCrLf
        SQL &= " 		ELSE 0.0 " & vbCrLf
        SQL &= " 	END as ValorAcrescimo, " & vbCrLf
        SQL &= " 	d.ValorTotal, " & vbCrLf
        ' The fixed 'A' marks update entries, beside the 'I' and 'E' written by the insert/delete
        ' trigger.
        SQL &= " 	'A' " & vbCrLf
        SQL &= " 	FROM deleted d " & vbCrLf
        SQL &= " 	INNER JOIN TAB_Produtos prod on d.CodProdutos = prod.Cod " & vbCrLf
        SQL &= " END; " & vbCrLf
        listaSQL.Add(SQL)

        ' Same logic as the service-order insert/delete trigger, applied to pre-sale items. The
        ' source columns differ (CodPreVenda, DescricaoProduto, Preco, Total) and the entries are
        ' tagged TipoDAV 2.
        SQL = "  CREATE TRIGGER TRG_GravaLogInsertDeleteDAV_TAB_PreVendaItens ON TAB_PreVendaItens AFTER INSERT, DELETE AS " & vbCrLf
        SQL &= " BEGIN " & vbCrLf
        SQL &= " 	DECLARE @tipoAlteracao CHAR(1) " & vbCrLf
        SQL &= " 	SET @tipoAlteracao = CASE WHEN EXISTS(SELECT * FROM inserted) THEN 'I' " & vbCrLf
        SQL &= " 							  WHEN EXISTS(SELECT * FROM deleted) THEN 'E' " & vbCrLf
        SQL &= " 							  ELSE NULL END " & vbCrLf
        SQL &= " 	IF @tipoAlteracao = 'E' " & vbCrLf
        SQL &= " 		INSERT INTO paf.TAB_DavLogs (DataHora, CodDAV, TipoDAV, CodProdutos, Descricao, Quantidade, ValorUnitario, ValorDesconto, ValorAcrescimo, ValorTotal, TipoAlteracao) " & vbCrLf
        SQL &= " 		SELECT GETDATE() as DataHoraAlteracao, " & vbCrLf
        SQL &= " 		d.CodPreVenda as CodDAV, " & vbCrLf
        ' TipoDAV tells the two source tables apart inside the shared log table. The re-link
        ' UPDATE statements further down filter on it.
        SQL &= " 		2 as TipoDAV, " & vbCrLf
        SQL &= " 		d.CodProdutos, " & vbCrLf
        SQL &= " 		isnull(d.DescricaoProduto, prod.Descricao) as Descricao, " & vbCrLf
        SQL &= " 		d.Quantidade, " & vbCrLf
        SQL &= " 		d.Preco, " & vbCrLf
        ' The same split is applied with Preco and Total. With Preco 5, Quantidade 4 and Total 18,
        ' the difference is -2, giving ValorDesconto 2 and ValorAcrescimo 0.0.
        SQL &= " 		CASE WHEN (d.Total - (d.Preco * d.Quantidade)) < 0 THEN ABS(d.Total - (d.Preco * d.Quantidade)) " & vbCrLf
        SQL &= " 			 ELSE 0.0 " & vbCrLf
        SQL &= " 		END as ValorDesconto, " & vbCrLf
        SQL &= " 		CASE WHEN (d.Total - (d.Preco * d.Quantidade)) > 0 THEN d.Total - (d.Preco * d.Quantidade) " & vbCrLf
        SQL &= " 			 ELSE 0.0 " & vbCrLf
        SQL &= " 		END as ValorAcrescimo, " & vbCrLf
        SQL &= " 		d.Total, " & vbCrLf
        SQL &= " 		@tipoAlteracao " & vbCrLf
        SQL &= " 		FROM deleted d " & vbCrLf
        SQL &= " 		INNER JOIN TAB_Produtos prod on d.CodProdutos = prod.Cod " & vbCrLf
        SQL &= " 	IF @tipoAlteracao = 'I' " & vbCrLf
        SQL &= " 		INSERT INTO paf.TAB_DavLogs (DataHora, CodDAV, TipoDAV, CodProdutos, Descricao, Quantidade, ValorUnitario, ValorDesconto, ValorAcrescimo, ValorTotal, TipoAlteracao) " & vbCrLf
        SQL &= " 		SELECT GETDATE() as DataHoraAlteracao, " & vbCrLf
        SQL &= " 		i.CodPreVenda as CodDAV, " & vbCrLf
        SQL &= " 		2 as TipoDAV, " & vbCrLf
        SQL &= " 		i.CodProdutos, " & vbCrLf
        SQL &= " 		isnull(i.DescricaoProduto, prod.Descricao) as Descricao, " & vbCrLf
        SQL &= " 		i.Quantidade, " & vbCrLf
        SQL &= " 		i.Preco, " & vbCrLf
        SQL &= " 		CASE WHEN (i.Total - (i.Preco * i.Quantidade)) < 0 THEN ABS(i.Total - (i.Preco * i.Quantidade)) " & vbCrLf
        SQL &= " 			 ELSE 0.0 " & vbCrLf
        SQL &= " 		END as ValorDesconto, " & vbCrLf
        SQL &= " 		CASE WHEN (i.Total - (i.Preco * i.Quantidade)) > 0 THEN i.Total - (i.Preco * i.Quantidade) " & vbCrLf
        SQL &= " 			 ELSE 0.0 " & vbCrLf
        SQL &= " 		END as ValorAcrescimo, " & vbCrLf
        SQL &= " 		i.Total, " & vbCrLf
        SQL &= " 		@tipoAlteracao " & vbCrLf
        SQL &= " 		FROM inserted i " & vbCrLf
        SQL &= " 		INNER JOIN TAB_Produtos prod on i.CodProdutos = prod.Cod " & vbCrLf
        SQL &= " END " & vbCrLf
        listaSQL.Add(SQL)

        ' Update trigger for pre-sale items. It watches the same kinds of columns as the
        ' service-order version and logs the pre-update values from deleted, tagged 'A'.
        SQL = "  CREATE TRIGGER TRG_GravaLogUpdateDAV_TAB_PreVendaItens ON TAB_PreVendaItens AFTER UPDATE AS " & vbCrLf
        SQL &= " IF UPDATE(CodProdutos) OR UPDATE(DescricaoProduto) OR UPDATE(Quantidade) OR UPDATE(Preco) OR UPDATE(Total) " & vbCrLf
        SQL &= " BEGIN " & vbCrLf
        SQL &= " 	INSERT INTO paf.TAB_DavLogs (DataHora, CodDAV, TipoDAV, CodProdutos, Descricao, Quantidade, ValorUnitario, ValorDesconto, ValorAcrescimo, ValorTotal, TipoAlteracao) " & vbCrLf
        SQL &= " 	SELECT GETDATE() as DataHoraAlteracao, " & vbCrLf
        SQL &= " 	d.CodPreVenda as CodDAV, " & vbCrLf
        SQL &= " 	2 as TipoDAV, " & vbCrLf
        SQL &= " 	d.CodProdutos, " & vbCrLf
        SQL &= " 	isnull(d.DescricaoProduto, prod.Descricao) as Descricao, " & vbCrLf
        SQL &= " 	d.Quantidade, " & vbCrLf
        SQL &= " 	d.Preco, " & vbCrLf
        SQL &= " 	CASE WHEN (d.Total - (d.Preco * d.Quantidade)) < 0 THEN ABS(d.Total - (d.Preco * d.Quantidade)) " & vbCrLf
        SQL &= " 		 ELSE 0.0 " & vbCrLf
        SQL &= " 	END as ValorDesconto, " & vbCrLf
        SQL &= " 	CASE WHEN (d.Total - (d.Preco * d.Quantidade)) > 0 THEN d.Total - (d.Preco * d.Quantidade) " & vbCrLf
        SQL &= " 		 ELSE 0.0 " & vbCrLf
        SQL &= " 	END as ValorAcrescimo, " & vbCrLf
        SQL &= " 	d.Total, " & vbCrLf
        SQL &= " 	'A' " & vbCrLf
        SQL &= " 	FROM deleted d " & vbCrLf
        SQL &= " 	INNER JOIN TAB_Produtos prod on d.CodProdutos = prod.Cod " & vbCrLf
        SQL &= " END " & vbCrLf
        listaSQL.Add(SQL)

        ' Redefines the service-order insert/delete trigger created by the first script. It now
        ' also copies CodUsuarios from the item row into the log, so items that are not yet tied
        ' to a document can still be traced to a user.
        SQL = "  ALTER TRIGGER [dbo].[TRG_GravaLogInsertDeleteDAV_TAB_OrdensServicosNewProdutos] ON [dbo].[TAB_OrdensServicosNewProdutos] AFTER INSERT, DELETE AS " & vbCrLf
        SQL &= " BEGIN " & vbCrLf
        SQL &= " 	DECLARE @tipoAlteracao CHAR(1) " & vbCrLf
        SQL &= " 	SET @tipoAlteracao = CASE WHEN EXISTS(SELECT * FROM inserted) THEN 'I' " & vbCrLf
        SQL &= " 							  WHEN EXISTS(SELECT * FROM deleted) THEN 'E' " & vbCrLf
        SQL &= " 							  ELSE NULL END " & vbCrLf
        SQL &= " 	IF @tipoAlteracao = 'E' " & vbCrLf
        ' CodUsuarios sits third in the column list, so the SELECT supplies d.CodUsuarios in that
        ' same third position. Both lists must stay aligned whenever a column is added.
        SQL &= " 		INSERT INTO paf.TAB_DavLogs (DataHora, CodDAV, CodUsuarios, TipoDAV, CodProdutos, Descricao, Quantidade, ValorUnitario, ValorDesconto, ValorAcrescimo, ValorTotal, TipoAlteracao) " & vbCrLf
        SQL &= " 		SELECT GETDATE() as DataHoraAlteracao, " & vbCrLf
        SQL &= " 		d.CodOrdensServicosNew as CodDAV, " & vbCrLf
        SQL &= " 		d.CodUsuarios as CodUsuarios, " & vbCrLf
        SQL &= " 		1 as TipoDAV, " & vbCrLf
        SQL &= " 		d.CodProdutos, " & vbCrLf
        SQL &= " 		isnull(d.DescricaoProdutos, prod.Descricao) as Descricao, " & vbCrLf
        SQL &= " 		d.Quantidade, " & vbCrLf
        SQL &= " 		d.ValorUnidade, " & vbCrLf
        SQL &= " 		CASE WHEN (d.ValorTotal - (d.ValorUnidade * d.Quantidade)) < 0 THEN ABS(d.ValorTotal - (d.ValorUnidade * d.Quantidade)) " & vbCrLf
        SQL &= " 			 ELSE 0.0 " & vbCrLf
        SQL &= " 		END as ValorDesconto, " & vbCrLf
        SQL &= " 		CASE WHEN (d.ValorTotal - (d.ValorUnidade * d.Quantidade)) > 0 THEN d.ValorTotal - (d.ValorUnidade * d.Quantidade) " & vbCrLf
        SQL &= " 			 ELSE 0.0 " & vbCrLf
        SQL &= " 		END as ValorAcrescimo, " & vbCrLf
        SQL &= " 		d.ValorTotal, " & vbCrLf
        SQL &= " 		@tipoAlteracao " & vbCrLf
        SQL &= " 		FROM deleted d " & vbCrLf
        SQL &= " 		INNER JOIN TAB_Produtos prod on d.CodProdutos = prod.Cod " & vbCrLf
        SQL &= " 	IF @tipoAlteracao = 'I' " & vbCrLf
        ' The insert branch takes CodUsuarios from inserted, in the same third position.
        SQL &= " 		INSERT INTO paf.TAB_DavLogs (DataHora, CodDAV, CodUsuarios, TipoDAV, CodProdutos, Descricao, Quantidade, ValorUnitario, ValorDesconto, ValorAcrescimo, ValorTotal, TipoAlteracao) " & vbCrLf
        SQL &= " 		SELECT GETDATE() as DataHoraAlteracao, " & vbCrLf
        SQL &= " 		i.CodOrdensServicosNew as CodDAV, " & vbCrLf
        SQL &= " 		i.CodUsuarios as CodUsuarios, " & vbCrLf
        SQL &= " 		1 as TipoDAV, " & vbCrLf
        SQL &= " 		i.CodProdutos, " & vbCrLf
        SQL &= " 		isnull(i.DescricaoProdutos, prod.Descricao) as Descricao, " & vbCrLf
        SQL &= " 		i.Quantidade, " & vbCrLf
        SQL &= " 		i.ValorUnidade, " & vbCrLf
        SQL &= " 		CASE WHEN (i.ValorTotal - (i.ValorUnidade * i.Quantidade)) < 0 THEN ABS(i.ValorTotal - (i.ValorUnidade * i.Quantidade)) " & vbCrLf
        SQL &= " 			 ELSE 0.0 " & vbCrLf
        SQL &= " 		END as ValorDesconto, " & vbCrLf
        SQL &= " 		CASE WHEN (i.ValorTotal - (i.ValorUnidade * i.Quantidade)) > 0 THEN i.ValorTotal - (i.ValorUnidade * i.Quantidade) " & vbCrLf
        SQL &= " 			 ELSE 0.0 " & vbCrLf
        SQL &= " 		END as ValorAcrescimo, " & vbCrLf
        SQL &= " 		i.ValorTotal, " & vbCrLf
        SQL &= " 		@tipoAlteracao " & vbCrLf
        SQL &= " 		FROM inserted i " & vbCrLf
        SQL &= " 		INNER JOIN TAB_Produtos prod on i.CodProdutos = prod.Cod " & vbCrLf
        SQL &= " END; " & vbCrLf
        listaSQL.Add(SQL)

        ' Redefines the service-order update trigger. CodOrdensServicosNew is added to the watched
        ' columns, so assigning items to an order fires the trigger.
        SQL = "  ALTER TRIGGER [dbo].[TRG_GravaLogUpdateDAV_TAB_OrdensServicosNewProdutos] ON [dbo].[TAB_OrdensServicosNewProdutos] AFTER UPDATE AS " & vbCrLf
        SQL &= " IF UPDATE(CodOrdensServicosNew) OR UPDATE(CodProdutos) OR UPDATE(DescricaoProdutos) OR UPDATE(Quantidade) OR UPDATE(ValorUnidade) OR UPDATE(ValorTotal) " & vbCrLf
        SQL &= " BEGIN " & vbCrLf
        SQL &= " 	DECLARE @gravouOS BIT " & vbCrLf
        ' The flag becomes 1 when an item moves from having no order (NULL or 0) to a positive
        ' order code and, at the same time, its CodUsuarios goes from positive to NULL or 0.
        ' inserted and deleted are combined without a join condition, so any one new row paired
        ' with any one old row can satisfy the test. The ELSE 0 keeps the flag from ever being
        ' NULL.
        SQL &= "  	SET @gravouOS = CASE WHEN EXISTS(SELECT * FROM inserted i, deleted d " & vbCrLf
        SQL &= " 									 WHERE (i.CodOrdensServicosNew > 0 AND isnull(d.CodOrdensServicosNew, 0) = 0) " & vbCrLf
        SQL &= " 									 AND (ISNULL(i.CodUsuarios, 0) = 0 AND d.CodUsuarios > 0)) THEN 1 " & vbCrLf
        SQL &= " 						 ELSE 0 END " & vbCrLf
        ' Both variables hold a single value taken from one row of each pseudo-table. The re-link
        ' UPDATE uses them to choose which log rows to change and what order code to give them.
        SQL &= " 	DECLARE @codUsuarios INT = (SELECT TOP 1 ISNULL(CodUsuarios, 0) FROM deleted) " & vbCrLf
        SQL &= " 	DECLARE @codDAV INT = (SELECT TOP 1 CodOrdensServicosNew FROM inserted) " & vbCrLf
        SQL &= " 	IF @gravouOS = 1 " & vbCrLf
        ' Worked example: the old row has order 0 and user 5, and the new row has order 120 and no
        ' user. The flag is 1, so log rows with CodUsuarios 5, no CodDAV and TipoDAV 1 get CodDAV
        ' 120 and CodUsuarios NULL, and no 'A' row is added for this statement.
        SQL &= " 		UPDATE paf.TAB_DavLogs SET CodUsuarios = NULL, CodDAV = @codDAV WHERE CodUsuarios = @codUsuarios AND isnull(CodDAV, 0) = 0 AND TipoDAV = 1 " & vbCrLf
        ' The blank line does not end the IF; it governs the INSERT...SELECT that follows. Since
        ' the flag is always 0 or 1, exactly one of the two branches runs.
        SQL &= " 	IF @gravouOS = 0 " & vbCrLf
        SQL &= " " & vbCrLf
        SQL &= "  		INSERT INTO paf.TAB_DavLogs (DataHora, CodDAV, CodUsuarios, TipoDAV, CodProdutos, Descricao, Quantidade, ValorUnitario, ValorDesconto, ValorAcrescimo, ValorTotal, TipoAlteracao) " & vbCrLf
        SQL &= " 	    SELECT GETDATE() as DataHoraAlteracao, " & vbCrLf
        ' On this path the old order code and user are logged as they were before the update. For
        ' an item not yet on an order, that means CodDAV may be 0 or NULL with a user set.
        SQL &= " 	    d.CodOrdensServicosNew as CodDAV, " & vbCrLf
        SQL &= " 	    d.CodUsuarios as CodUsuarios, " & vbCrLf
        SQL &= " 	    1 as TipoDAV, " & vbCrLf
        SQL &= " 	    d.CodProdutos, " & vbCrLf
        SQL &= " 	    isnull(d.DescricaoProdutos, prod.Descricao) as Descricao, " & vbCrLf
        SQL &= " 	    d.Quantidade, " & vbCrLf
        SQL &= " 	    d.ValorUnidade, " & vbCrLf
        SQL &= " 	    CASE WHEN (d.ValorTotal - (d.ValorUnidade * d.Quantidade)) < 0 THEN ABS(d.ValorTotal - (d.ValorUnidade * d.Quantidade)) " & vbCrLf
        SQL &= " 		     ELSE 0.0 " & vbCrLf
        SQL &= " 	    END as ValorDesconto, " & vbCrLf
        SQL &= " 	    CASE WHEN (d.ValorTotal - (d.ValorUnidade * d.Quantidade)) > 0 THEN d.ValorTotal - (d.ValorUnidade * d.Quantidade) " & vbCrLf
        SQL &= " 		     ELSE 0.0 " & vbCrLf
        SQL &= " 	    END as ValorAcrescimo, " & vbCrLf
        SQL &= " 	    d.ValorTotal, " & vbCrLf
        SQL &= " 	    'A' " & vbCrLf
        SQL &= " 	    FROM deleted d " & vbCrLf
        SQL &= " 	    INNER JOIN TAB_Produtos prod on d.CodProdutos = prod.Cod " & vbCrLf
        SQL &= " END; " & vbCrLf
        listaSQL.Add(SQL)

        ' Redefines the pre-sale insert/delete trigger created by the third script, adding
        ' CodUsuarios in the same position as in the service-order version.
        SQL = "  ALTER TRIGGER [dbo].[TRG_GravaLogInsertDeleteDAV_TAB_PreVendaItens] ON [dbo].[TAB_PreVendaItens] AFTER INSERT, DELETE AS " & vbCrLf
        SQL &= " BEGIN " & vbCrLf
        SQL &= " 	DECLARE @tipoAlteracao CHAR(1) " & vbCrLf
        SQL &= " 	SET @tipoAlteracao = CASE WHEN EXISTS(SELECT * FROM inserted) THEN 'I' " & vbCrLf
        SQL &= " 							  WHEN EXISTS(SELECT * FROM deleted) THEN 'E' " & vbCrLf
        SQL &= " 							  ELSE NULL END " & vbCrLf
        SQL &= " 	IF @tipoAlteracao = 'E' " & vbCrLf
        SQL &= " 		INSERT INTO paf.TAB_DavLogs (DataHora, CodDAV, CodUsuarios, TipoDAV, CodProdutos, Descricao, Quantidade, ValorUnitario, ValorDesconto, ValorAcrescimo, ValorTotal, TipoAlteracao) " & vbCrLf
        SQL &= " 		SELECT GETDATE() as DataHoraAlteracao, " & vbCrLf
        SQL &= " 		d.CodPreVenda as CodDAV, " & vbCrLf
        ' The user code comes from the deleted row, so an item removed before being attached to a
        ' pre-sale still records who held it.
        SQL &= " 		d.CodUsuarios as CodUsuarios, " & vbCrLf
        SQL &= " 		2 as TipoDAV, " & vbCrLf
        SQL &= " 		d.CodProdutos, " & vbCrLf
        SQL &= " 		isnull(d.DescricaoProduto, prod.Descricao) as Descricao, " & vbCrLf
        SQL &= " 		d.Quantidade, " & vbCrLf
        SQL &= " 		d.Preco, " & vbCrLf
        SQL &= " 		CASE WHEN (d.Total - (d.Preco * d.Quantidade)) < 0 THEN ABS(d.Total - (d.Preco * d.Quantidade)) " & vbCrLf
        SQL &= " 			 ELSE 0.0 " & vbCrLf
        SQL &= " 		END as ValorDesconto, " & vbCrLf
        SQL &= " 		CASE WHEN (d.Total - (d.Preco * d.Quantidade)) > 0 THEN d.Total - (d.Preco * d.Quantidade) " & vbCrLf
        SQL &= " 			 ELSE 0.0 " & vbCrLf
        SQL &= " 		END as ValorAcrescimo, " & vbCrLf
        SQL &= " 		d.Total, " & vbCrLf
        SQL &= " 		@tipoAlteracao " & vbCrLf
        SQL &= " 		FROM deleted d " & vbCrLf
        SQL &= " 		INNER JOIN TAB_Produtos prod on d.CodProdutos = prod.Cod " & vbCrLf
        SQL &= " 	IF @tipoAlteracao = 'I' " & vbCrLf
        SQL &= " 		INSERT INTO paf.TAB_DavLogs (DataHora, CodDAV, CodUsuarios, TipoDAV, CodProdutos, Descricao, Quantidade, ValorUnitario, ValorDesconto, ValorAcrescimo, ValorTotal, TipoAlteracao) " & vbCrLf
        SQL &= " 		SELECT GETDATE() as DataHoraAlteracao, " & vbCrLf
        SQL &= " 		i.CodPreVenda as CodDAV, " & vbCrLf
        SQL &= " 		i.CodUsuarios as CodUsuarios, " & vbCrLf
        SQL &= " 		2 as TipoDAV, " & vbCrLf
        SQL &= " 		i.CodProdutos, " & vbCrLf
        SQL &= " 		isnull(i.DescricaoProduto, prod.Descricao) as Descricao, " & vbCrLf
        SQL &= " 		i.Quantidade, " & vbCrLf
        SQL &= " 		i.Preco, " & vbCrLf
        SQL &= " 		CASE WHEN (i.Total - (i.Preco * i.Quantidade)) < 0 THEN ABS(i.Total - (i.Preco * i.Quantidade)) " & vbCrLf
        SQL &= " 			 ELSE 0.0 " & vbCrLf
        SQL &= " 		END as ValorDesconto, " & vbCrLf
        SQL &= " 		CASE WHEN (i.Total - (i.Preco * i.Quantidade)) > 0 THEN i.Total - (i.Preco * i.Quantidade) " & vbCrLf
        SQL &= " 			 ELSE 0.0 " & vbCrLf
        SQL &= " 		END as ValorAcrescimo, " & vbCrLf
        SQL &= " 		i.Total, " & vbCrLf
        SQL &= " 		@tipoAlteracao " & vbCrLf
        SQL &= " 		FROM inserted i " & vbCrLf
        SQL &= " 		INNER JOIN TAB_Produtos prod on i.CodProdutos = prod.Cod " & vbCrLf
        SQL &= " END " & vbCrLf
        listaSQL.Add(SQL)

        ' Redefines the pre-sale update trigger. CodPreVenda is now watched, so attaching items to
        ' a pre-sale fires the trigger and can reach the re-link branch below.
        SQL = "  ALTER TRIGGER [dbo].[TRG_GravaLogUpdateDAV_TAB_PreVendaItens] ON [dbo].[TAB_PreVendaItens] AFTER UPDATE AS " & vbCrLf
        SQL &= " IF UPDATE(CodPreVenda) OR UPDATE(CodProdutos) OR UPDATE(DescricaoProduto) OR UPDATE(Quantidade) OR UPDATE(Preco) OR UPDATE(Total) " & vbCrLf
        SQL &= " BEGIN " & vbCrLf
        SQL &= " 	DECLARE @gravouPreVenda BIT " & vbCrLf
        ' Same test as the service-order version: the item gains a positive CodPreVenda where it
        ' had none, and loses its user. Any matching pair of new and old rows sets the flag to 1.
        SQL &= "  	SET @gravouPreVenda = CASE WHEN EXISTS(SELECT * FROM inserted i, deleted d " & vbCrLf
        SQL &= " 										   WHERE (i.CodPreVenda > 0 AND isnull(d.CodPreVenda, 0) = 0) " & vbCrLf
        SQL &= " 										   AND (ISNULL(i.CodUsuarios, 0) = 0 AND d.CodUsuarios > 0)) THEN 1 " & vbCrLf
        SQL &= " 						  ELSE 0 END " & vbCrLf
        ' CodPreVenda from inserted becomes the CodDAV written onto the re-linked log rows.
        SQL &= " 	DECLARE @codUsuarios INT = (SELECT TOP 1 ISNULL(CodUsuarios, 0) FROM deleted) " & vbCrLf
        SQL &= " 	DECLARE @codDAV INT = (SELECT TOP 1 CodPreVenda FROM inserted) " & vbCrLf
        SQL &= " 	IF @gravouPreVenda = 1 " & vbCrLf
        ' Filtering on TipoDAV 2 leaves service-order log rows for the same user untouched. For
        ' example, user 7's unattached pre-sale entries get the new CodPreVenda, while user 7's
        ' TipoDAV 1 entries stay as they were.
        SQL &= " 		UPDATE paf.TAB_DavLogs SET CodUsuarios = NULL, CodDAV = @codDAV WHERE CodUsuarios = @codUsuarios AND isnull(CodDAV, 0) = 0 AND TipoDAV = 2 " & vbCrLf
        ' When no re-link applies, the pre-update row is logged as an 'A' entry with its old
        ' CodPreVenda and user.
        SQL &= " 	IF @gravouPreVenda = 0 " & vbCrLf
        SQL &= " 	    INSERT INTO paf.TAB_DavLogs (DataHora, CodDAV, CodUsuarios, TipoDAV, CodProdutos, Descricao, Quantidade, ValorUnitario, ValorDesconto, ValorAcrescimo, ValorTotal, TipoAlteracao) " & vbCrLf
        SQL &= " 	    SELECT GETDATE() as DataHoraAlteracao, " & vbCrLf
        SQL &= " 	    d.CodPreVenda as CodDAV, " & vbCrLf
        SQL &= " 	    d.CodUsuarios as CodUsuarios, " & vbCrLf
        SQL &= " 	    2 as TipoDAV, " & vbCrLf
        SQL &= " 	    d.CodProdutos, " & vbCrLf
        SQL &= " 	    isnull(d.DescricaoProduto, prod.Descricao) as Descricao, " & vbCrLf
        SQL &= " 	    d.Quantidade, " & vbCrLf
        SQL &= " 	    d.Preco, " & vbCrLf
        SQL &= " 	    CASE WHEN (d.Total - (d.Preco * d.Quantidade)) < 0 THEN ABS(d.Total - (d.Preco * d.Quantidade)) " & vbCrLf
        SQL &= " 		     ELSE 0.0 " & vbCrLf
        SQL &= " 	    END as ValorDesconto, " & vbCrLf
        SQL &= " 	    CASE WHEN (d.Total - (d.Preco * d.Quantidade)) > 0 THEN d.Total - (d.Preco * d.Quantidade) " & vbCrLf
        SQL &= " 		     ELSE 0.0 " & vbCrLf
        SQL &= " 	    END as ValorAcrescimo, " & vbCrLf
        SQL &= " 	    d.Total, " & vbCrLf
        SQL &= " 	    'A' " & vbCrLf
        SQL &= " 	    FROM deleted d " & vbCrLf
        SQL &= " 	    INNER JOIN TAB_Produtos prod on d.CodProdutos = prod.Cod " & vbCrLf
        SQL &= " END " & vbCrLf
        listaSQL.Add(SQL)

        ' The list always holds exactly eight scripts: four CREATE followed by four ALTER.
        Return listaSQL
    End Function

    ''' <summary>
    ''' Converts the raw strings into QuerySQL entities numbered in list order.
    ''' </summary>
    Public Function CarregaQuerySQL() As List(Of QuerySQL)
        Dim listaSQL As ArrayList = RetornaQuerySQL()
        Dim retorno As New List(Of QuerySQL)

        ' Cod is the zero-based index plus one, so the first CREATE gets 1 and the last ALTER gets
        ' 8. Inserting a script in the middle shifts the Cod of every script after it.
        For i As Integer = 0 To listaSQL.Count - 1
            ' ArrayList items are typed Object. Passing listaSQL(i) to the String parameter relies
            ' on Visual Basic's implicit conversion.
            retorno.Add(AdicionaQuerySQL((i + 1), listaSQL(i)))
        Next

        Return retorno
    End Function

    ''' <summary>
    ''' Builds one QuerySQL by setting only Cod and Query. Every other member keeps whatever default
    ''' the entity gives it.
    ''' </summary>
    Private Function AdicionaQuerySQL(ByVal _Cod As Integer, ByVal _Query As String) As QuerySQL
        Dim NovoQuerySQL As New QuerySQL
        NovoQuerySQL.Cod = _Cod
        NovoQuerySQL.Query = _Query
        Return NovoQuerySQL
    End Function

End Class
End Namespace
