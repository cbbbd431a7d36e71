Imports Jalritor.Util

Namespace Scripts_ERP
Partial Friend Class SQLsNewDataBaseDados

    ''' <summary>
    ''' Builds, but does not run, the text of every INSERT that seeds the accounting tables, and
    ''' returns it as one string. It takes no input and reads no state, so every call returns the
    ''' same text. All keys are literal values, so the rows depend on each other only through the
    ''' numbers written here.
    ''' </summary>
    Private Function CarregaSQLContabilidade() As String

        ' Accumulates the whole script. Each row is its own INSERT with no semicolon between
        ' statements; T-SQL accepts this because the spaces at both ends of every fragment keep
        ' one statement from running into the next.
        Dim sSQL As String = ""
        ' Holds the "Insert Into ... values" header of the table being filled, and is prefixed to
        ' every row. It is reassigned before each table, so a row appended after a reassignment
        ' lands in the new table, and its values must match that table's column list.
        Dim sSQLCompl As String = ""

        ' Links income-statement items to their inputs. With Tipo 'I', CodPlanoContas holds the
        ' Cod of another item in TAB_ContabilidadeDreItens. With Tipo 'P', it holds the Cod of an
        ' account in TAB_ContabilidadePlanoContas. Operador is the sign applied to that input.
        ' These rows come before the items and accounts they name, so any check between the tables
        ' has to allow that order within the script.
        sSQLCompl = " Insert Into TAB_ContabilidadeDreContas (Cod, CodContabilidadeDreItens, Tipo, CodPlanoContas, Operador) values "
        ' Item 3 is built as +item 1 -item 2 (this row and the next) -item 4 (Cod 22). For
        ' example, gross 1000, deductions 50 and taxes 120 give 830.
        sSQL = sSQL & sSQLCompl & " (7, 3, 'I', 1, '+') "
        ' The '-' takes item 2 away whole. Item 2 sums account 96 with '+' (link Cod 14), so
        ' deductions stay positive amounts and get their sign only here.
        sSQL = sSQL & sSQLCompl & " (8, 3, 'I', 2, '-') "
        ' 'P' rows point to group accounts seeded below. 135 is DESPESAS COM PESSOAL and feeds
        ' item 7. 90 is VENDAS DE MERCADORIAS and feeds item 1. The account Cods must match the
        ' chart rows exactly.
        sSQL = sSQL & sSQLCompl & " (12, 7, 'P', 135, '+') "
        ' This link names the level-4 group row 90, not the level-5 rows 91 and 92 under it by
        ' CodContaPai. Cod 269 ('3.1.1.01.03') sits under 90 only by its Conta number.
        sSQL = sSQL & sSQLCompl & " (13, 1, 'P', 90, '+') "
        ' Item 2 takes account 96 (DEDUCOES DE VENDAS), and item 4 on the next row takes account
        ' 101 (IMPOSTOS SOBRE VENDAS).
        sSQL = sSQL & sSQLCompl & " (14, 2, 'P', 96, '+') "
        sSQL = sSQL & sSQLCompl & " (15, 4, 'P', 101, '+') "
        ' Items 8 to 13 each take one level-2 or level-3 group: 161, 200, 212, 228, 233 and 255 in
        ' turn.
        sSQL = sSQL & sSQLCompl & " (16, 8, 'P', 161, '+') "
        ' 200 is '3.3.3', a level-3 row under 133, at the same level as 161 on the row above.
        sSQL = sSQL & sSQLCompl & " (17, 9, 'P', 200, '+') "
        ' 212 is the level-2 row '3.4' and holds both the income branch 213 and the expense branch
        ' 220. Link Cod 29 subtracts item 10 in item 14, so the whole of 212 enters the result
        ' with a minus.
        sSQL = sSQL & sSQLCompl & " (18, 10, 'P', 212, '+') "
        ' 228 is the level-2 row '3.5'. Link Cod 30 subtracts item 11 in item 14.
        sSQL = sSQL & sSQLCompl & " (19, 11, 'P', 228, '+') "
        ' 233 is the level-2 row '3.6'. Link Cod 31 adds item 12 in item 14.
        sSQL = sSQL & sSQLCompl & " (20, 12, 'P', 233, '+') "
        ' 255 is '3.9.1', at level 3. Its CodContaPai is null, unlike the other accounts linked
        ' here. The link stores the account Cod itself, so a null parent does not keep it from
        ' naming the row.
        sSQL = sSQL & sSQLCompl & " (21, 13, 'P', 255, '+') "
        ' Third operand of item 3: item 4 is subtracted.
        sSQL = sSQL & sSQLCompl & " (22, 3, 'I', 4, '-') "
        ' Item 6 is +item 3 -item 5. Net revenue 830 with item 5 at 300 gives 530.
        sSQL = sSQL & sSQLCompl & " (23, 6, 'I', 3, '+') "
        ' No other link reads item 5, so CMV reaches the result only through item 6 and, from
        ' there, item 14.
        sSQL = sSQL & sSQLCompl & " (24, 6, 'I', 5, '-') "
        ' From here to Cod 35, every row targets item 14. It starts from +item 6 and adds or
        ' subtracts items 7 to 13 by the Operador on each row. The result therefore depends on
        ' items 3 and 6 being built first.
        sSQL = sSQL & sSQLCompl & " (25, 14, 'I', 6, '+') "
        ' Item 7 gets account 135 through link Cod 12 and is subtracted here. With items 6 to 13
        ' at 530, 100, 50, 20, 30, 10, 40 and 15, item 14 is 530 - 100 - 50 - 20 - 30 - 10 + 40 +
        ' 15 = 375.
        sSQL = sSQL & sSQLCompl & " (26, 14, 'I', 7, '-') "
        ' Item 8's link does not sit between Cod 26 and this row. It comes last as Cod 35, so the
        ' links for item 14 are not in item order.
        sSQL = sSQL & sSQLCompl & " (28, 14, 'I', 9, '-') "
        ' Subtracts item 10, which gets account 212 through link Cod 18.
        sSQL = sSQL & sSQLCompl & " (29, 14, 'I', 10, '-') "
        ' Subtracts item 11, which gets account 228 through link Cod 19.
        sSQL = sSQL & sSQLCompl & " (30, 14, 'I', 11, '-') "
        ' The Operador turns to '+' for the last two inputs. Items 12 and 13 carry accounts 233
        ' and 255 and raise the result.
        sSQL = sSQL & sSQLCompl & " (31, 14, 'I', 12, '+') "
        ' Item 13 gets account 255 through link Cod 21.
        sSQL = sSQL & sSQLCompl & " (32, 14, 'I', 13, '+') "
        ' Item 1 has three 'P' inputs, all '+': account 90 (Cod 13 above), 93 SERVICOS PRESTADOS,
        ' and 98 OUTRAS RECEITAS.
        sSQL = sSQL & sSQLCompl & " (33, 1, 'P', 93, '+') "
        sSQL = sSQL & sSQLCompl & " (34, 1, 'P', 98, '+') "
        ' Cod values here are explicit and not contiguous (7, 8, 12 to 26, then 28 onward). New
        ' rows need a Cod that is not already used.
        sSQL = sSQL & sSQLCompl & " (35, 14, 'I', 8, '-') "

        ' Income-statement lines. Sequencia, not Cod, gives their position. The (+)/(-)/(=)
        ' prefixes are only label text; the sign used when combining inputs is the Operador on the
        ' link rows above.
        sSQLCompl = " Insert Into TAB_ContabilidadeDreItens (Cod, Descricao, Sequencia) values "
        ' Links name item Cods in CodContabilidadeDreItens and, on 'I' rows, in CodPlanoContas, so
        ' renumbering an item means updating every link that uses it. Item 1 has three 'P' inputs
        ' and no 'I' input.
        sSQL = sSQL & sSQLCompl & " (1, '(+) RECEITA BRUTA', 1) "
        ' The '(-)' in the label negates nothing. Item 2 sums account 96 with '+', and link Cod 8
        ' subtracts it at item 3.
        sSQL = sSQL & sSQLCompl & " (2, '(-) DEDUÇÕES DA RECEITA', 2) "
        ' Cod 3 has Sequencia 4 while Cod 4 has Sequencia 3, so taxes on sales appear before net
        ' revenue even though their Cods are in the other order.
        sSQL = sSQL & sSQLCompl & " (3, '(=) RECEITA LIQUIDA', 4) "
        ' Item 4 sums account 101 (link Cod 15), and link Cod 22 subtracts it at item 3.
        sSQL = sSQL & sSQLCompl & " (4, '(-) IMPOSTOS SOBRE VENDAS', 3) "
        ' No link row above has item 5 as its target. Item 6 uses item 5 as a '-' operand.
        sSQL = sSQL & sSQLCompl & " (5, 'CMV', 5) "
        ' Item 6 is +item 3 -item 5 (links 23 and 24) and is the starting operand of item 14 (link
        ' 25).
        sSQL = sSQL & sSQLCompl & " (6, '(=) LUCRO BRUTO', 6) "
        ' Fed by account 135 through link 12, subtracted from item 14 by link 26.
        sSQL = sSQL & sSQLCompl & " (7, '(-) DESPESAS COM PESSOAL', 7) "
        ' Fed by account 161 through link 16, subtracted from item 14 by link 35.
        sSQL = sSQL & sSQLCompl & " (8, '(-) OUTRAS DESPESAS OPERACIONAIS', 8) "
        ' Fed by account 200 through link 17, subtracted from item 14 by link 28.
        sSQL = sSQL & sSQLCompl & " (9, '(-) DESPESAS TRIBUTARIAS', 9) "
        ' Fed by account 212 through link 18, subtracted from item 14 by link 29.
        sSQL = sSQL & sSQLCompl & " (10, '(-) ENCARGOS FINANCEIROS', 10) "
        ' Fed by account 228 through link 19, subtracted from item 14 by link 30.
        sSQL = sSQL & sSQLCompl & " (11, '(-) DESPESAS NAO OPERACIONAIS', 11) "
        ' Fed by account 233 through link 20, added to item 14 by link 31.
        sSQL = sSQL & sSQLCompl & " (12, '(+) RECEITAS NAO OPERACIONAIS', 12) "
        ' Fed by account 255 through link 21, added to item 14 by link 32.
        sSQL = sSQL & sSQLCompl & " (13, '(+) OUTRAS RECEITAS', 13) "
        ' Item 14 is the last line (Sequencia 14) and is the target of the Cod 25 to 35 links
        ' above.
        sSQL = sSQL & sSQLCompl & " (14, '(=) RESULTADO LIQUIDO DO EXERCICIO', 14) "

        ' Account mapping per operation type. For each of 18 values there is a debit account (…D),
        ' a credit account (…C) and a history code. That makes 54 columns plus Cod, CodEmpresas
        ' and CodNaturezaOperacao, for 57 in all. Every row must supply exactly that many values,
        ' in that order.
        sSQLCompl = " Insert Into TAB_ContabilidadeIntegracaoNaturezas (Cod, CodEmpresas, CodNaturezaOperacao, Conta_Valor_LiquidoD, Conta_Valor_LiquidoC, CodHistoricos_Liquido, Conta_Valor_ProdutoD, Conta_Valor_ProdutoC, CodHistoricos_Produto, Conta_Valor_DescontoD, Conta_Valor_DescontoC, CodHistoricos_Desconto, Conta_Valor_FreteD, Conta_Valor_FreteC, CodHistoricos_Frete, Conta_Valor_DespesaD, Conta_Valor_DespesaC, CodHistoricos_Despesa, Conta_Valor_ICMSD, Conta_Valor_ICMSC, CodHistoricos_ICMS, Conta_Valor_IPID, Conta_Valor_IPIC, CodHistoricos_IPI, Conta_Valor_AcrescimoD, Conta_Valor_AcrescimoC, CodHistoricos_Acrescimo, Conta_Valor_ServicoD, Conta_Valor_ServicoC, CodHistoricos_Servico, Conta_Valor_IrrfD, Conta_Valor_IrrfC, CodHistoricos_Irrf, Conta_Valor_InssD, Conta_Valor_InssC, CodHistoricos_Inss, Conta_Valor_IssD, Conta_Valor_IssC, CodHistoricos_Iss, Conta_Valor_ICMSSTD, Conta_Valor_ICMSSTC, CodHistoricos_ICMSST, Conta_Valor_ProdutoLiquidoD, Conta_Valor_ProdutoLiquidoC, CodHistoricos_ProdutoLiquido, Conta_Valor_ProdutoCustoD, Conta_Valor_ProdutoCustoC, CodHistoricos_ProdutoCusto, Conta_Valor_PisD, Conta_Valor_PisC, CodHistoricos_Pis, Conta_Valor_CofinsD, Conta_Valor_CofinsC, CodHistoricos_Cofins, Conta_Valor_FunruralD, Conta_Valor_FunruralC, CodHistoricos_Funrural) values "
        ' Rows 1 to 5 cover operation types 1 to 5 for CodEmpresas 0. Every account and history is
        ' null, so these rows carry no posting until they are filled in.
        sSQL = sSQL & sSQLCompl & " (1, 0, 1, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null) "
        ' Rows 2 to 5 differ from Cod 1 only in Cod and CodNaturezaOperacao, which are equal in
        ' each row. A column added to the header needs one more value in all five rows, or SQL
        ' Server rejects the INSERT for a column/value count mismatch.
        sSQL = sSQL & sSQLCompl & " (2, 0, 2, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null) "
        ' Within each triple the order is debit account, credit account, history code, following
        ' the …D, …C and CodHistoricos_ names in the header.
        sSQL = sSQL & sSQLCompl & " (3, 0, 3, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null) "
        ' CodEmpresas 0 sets these rows apart from the invoice mappings below, which name
        ' companies 1, 2, 3, 4, 6 and 8.
        sSQL = sSQL & sSQLCompl & " (4, 0, 4, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null) "
        ' Last blank operation-type row. Operation types 15 and 21, which have invoice mappings
        ' below, have no row in this table.
        sSQL = sSQL & sSQLCompl & " (5, 0, 5, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null, null) "

        ' Account mapping per invoice. Each value has two legs (the base name and the same name
        ' ending in 2), and each leg is a triple of account, history code and DC. That is 24
        ' triples, 72 columns, plus Cod, CodEmpresas and CodNaturezaOperacao, for 75 in all. A leg
        ' with no account has null, null and DC '' (some rows use 'N' on the Servico legs). Used
        ' legs carry 'D' or 'C'.
        sSQLCompl = " Insert Into TAB_ContabilidadeIntegracaoNotas (Cod, CodEmpresas, CodNaturezaOperacao, Conta_Valor_Liquido, CodHistoricos_Liquido, DC_Liquido, Conta_Valor_Liquido2, CodHistoricos_Liquido2, DC_Liquido2, Conta_Valor_Produto, CodHistoricos_Produto, DC_Produto, Conta_Valor_Produto2, CodHistoricos_Produto2, DC_Produto2, Conta_Valor_Desconto, CodHistoricos_Desconto, DC_Desconto, Conta_Valor_Desconto2, CodHistoricos_Desconto2, DC_Desconto2, Conta_Valor_Frete, CodHistoricos_Frete, DC_Frete, Conta_Valor_Frete2, CodHistoricos_Frete2, DC_Frete2, Conta_Valor_Despesa, CodHistoricos_Despesa, DC_Despesa, Conta_Valor_Despesa2, CodHistoricos_Despesa2, DC_Despesa2, Conta_Valor_ICM, CodHistoricos_ICM, DC_ICM, Conta_Valor_ICM2, CodHistoricos_ICM2, DC_ICM2, Conta_Valor_IPI, CodHistoricos_IPI, DC_IPI, Conta_Valor_IPI2, CodHistoricos_IPI2, DC_IPI2, Conta_Valor_Acrescimo, CodHistoricos_Acrescimo, DC_Acrescimo, Conta_Valor_Acrescimo2, CodHistoricos_Acrescimo2, DC_Acrescimo2, Conta_Valor_Servico, CodHistoricos_Servico, DC_Servico, Conta_Valor_Servico2, CodHistoricos_Servico2, DC_Servico2, Conta_Valor_Irrf, CodHistoricos_Irrf, DC_Irrf, Conta_Valor_Irrf2, CodHistoricos_Irrf2, DC_Irrf2, Conta_Valor_Inss, CodHistoricos_Inss, DC_Inss, Conta_Valor_Inss2, CodHistoricos_Inss2, DC_Inss2, Conta_Valor_Iss, CodHistoricos_Iss, DC_Iss, Conta_Valor_Iss2, CodHistoricos_Iss2, DC_Iss2) values "
        ' Company 1, operation type 3. The net value is credited to 251 (FORNECEDORES DE
        ' MERCADORIAS) and debited to 116 (COMPRA DE MERCADORIAS) under history 9. ICMS is
        ' credited to 124 (ICMS SOBRE COMPRAS) and debited to 16 (ICMS A COMPENSAR) under history
        ' 7. Each pair has one 'D' and one 'C', so a note with net 1000 and ICMS 180 posts 1000 on
        ' each side and 180 on each side.
        sSQL = sSQL & sSQLCompl & " (2, 1, 3, 251, 9, 'C', 116, 9, 'D', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', 124, 7, 'C', 16, 7, 'D', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '') "
        ' Company 4, operation type 2. The net value debits 5 (CAIXA) and credits 124, both under
        ' history 10. The ICMS legs match Cod 2 but use history 1.
        sSQL = sSQL & sSQLCompl & " (3, 4, 2, 5, 10, 'D', 124, 10, 'C', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', 124, 1, 'C', 16, 1, 'D', null, null, '', null, null, '', null, null, '', null, null, '', null, null, 'N', null, null, 'N', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '') "
        ' Here the two sides of the sale sit in different values rather than in a leg pair. The
        ' net value debits 5 (CAIXA), and the product value credits 91 (VENDAS A VISTA), each in
        ' its first leg only. ICMS credits 48 (ICMS A RECOLHER) and debits 103 (ICMS).
        sSQL = sSQL & sSQLCompl & " (4, 8, 1, 5, 1, 'D', null, null, '', 91, 1, 'C', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', 48, 8, 'C', 103, 8, 'D', null, null, '', null, null, '', null, null, '', null, null, '', null, null, 'N', null, null, 'N', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '') "
        ' Cods 10 to 13 repeat Cod 4's accounts for companies 2, 3, 4 and 6 with history 6 instead
        ' of 1. A change to the sale posting has to be repeated in each of these rows and in Cod
        ' 22.
        sSQL = sSQL & sSQLCompl & " (10, 2, 1, 5, 6, 'D', null, null, '', 91, 6, 'C', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', 48, 8, 'C', 103, 8, 'D', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '') "
        ' Company 3. As in Cods 10, 12 and 13, only the net and product histories change to 6; the
        ' ICMS legs keep history 8 from Cod 4. The Servico legs carry DC '' here, where Cods 4 and
        ' 22 carry 'N'.
        sSQL = sSQL & sSQLCompl & " (11, 3, 1, 5, 6, 'D', null, null, '', 91, 6, 'C', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', 48, 8, 'C', 103, 8, 'D', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '') "
        ' Company 4 already has Cod 3, for operation type 2, and this row covers operation type 1.
        ' In the rows seeded here, each pair of CodEmpresas and CodNaturezaOperacao appears only
        ' once.
        sSQL = sSQL & sSQLCompl & " (12, 4, 1, 5, 6, 'D', null, null, '', 91, 6, 'C', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', 48, 8, 'C', 103, 8, 'D', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '') "
        ' Company 6, the last of the four copies. When the net and product values are equal, say
        ' 1000, the debit to 5 and the credit to 91 balance, and ICMS of 180 posts 180 to 48 and
        ' 180 to 103.
        sSQL = sSQL & sSQLCompl & " (13, 6, 1, 5, 6, 'D', null, null, '', 91, 6, 'C', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', 48, 8, 'C', 103, 8, 'D', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '') "
        ' Same legs as Cod 2, except the credit side of the net value is 5 (CAIXA) and the
        ' operation type is 2.
        sSQL = sSQL & sSQLCompl & " (19, 1, 2, 5, 9, 'C', 116, 9, 'D', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', 124, 7, 'C', 16, 7, 'D', null, null, '', null, null, '', null, null, '', null, null, '', null, null, 'N', null, null, 'N', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '') "
        ' Only the ICMS legs are set. For operation type 15, no net or product value is posted.
        sSQL = sSQL & sSQLCompl & " (21, 1, 15, null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', 124, 7, 'C', 16, 7, 'D', null, null, '', null, null, '', null, null, '', null, null, '', null, null, 'N', null, null, 'N', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '') "
        ' Company 1 version of the sale mapping in Cod 4, with the same accounts and histories.
        sSQL = sSQL & sSQLCompl & " (22, 1, 1, 5, 1, 'D', null, null, '', 91, 1, 'C', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', 48, 8, 'C', 103, 8, 'D', null, null, '', null, null, '', null, null, '', null, null, '', null, null, 'N', null, null, 'N', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '') "
        ' Operation type 21 reverses a sale. It debits 97 (DEVOLUCOES/CANCELAMENTOS) and credits 5
        ' (CAIXA), with the same ICMS legs as Cod 2.
        sSQL = sSQL & sSQLCompl & " (25, 1, 21, 97, 1, 'D', 5, 1, 'C', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', 124, 7, 'C', 16, 7, 'D', null, null, '', null, null, '', null, null, '', null, null, '', null, null, 'N', null, null, 'N', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '', null, null, '') "

        ' One plan (Cod 1, company 1) with 5 levels. NrGrau1 to NrGrau8 match the digit count of
        ' each segment of Conta below: 1, 1, 1, 2 and 2, with levels 6 to 8 at 0. So '1.1.1.01.01'
        ' has segments 1 / 1 / 1 / 01 / 01. This row is appended directly, without sSQLCompl,
        ' which still holds the invoice header at this point.
        sSQL = sSQL & " Insert Into TAB_ContabilidadePlano (Cod, CodEmpresas, Descricao, Graus, NrGrau1, NrGrau2, NrGrau3, NrGrau4, NrGrau5, NrGrau6, NrGrau7, NrGrau8) values (1, 1, 'PLANO 1', 5, 1, 1, 1, 2, 2, 0, 0, 0) "

        ' Chart of accounts for plan 1 (CodPlanos). In every row, ContaNumero equals Cod and
        ' GrauConta equals the number of segments in Conta. CodContaPai is the Cod of the parent
        ' row, and 0 marks the three roots (1, 38, 87). TipoAnalize is 1 on level-5 rows and 0 on
        ' the grouping rows above them.
        sSQLCompl = " Insert Into TAB_ContabilidadePlanoContas (Cod, CodPlanos, ContaNumero, Conta, Descricao, NomeGrupoDespesa, Destino, Base, GrauConta, PlanoConta, TipoConta, TipoDespesa, Semana, TipoAnalize, subgrupo, CodContaPai, PlanoContasReferencial, DataUltimaAlteracao, BloquearLancamentosFinanceiro, AgrupamentoFinanceiro) values "
        ' Asset root. TipoConta '01' is used for every account under '1'.
        sSQL = sSQL & sSQLCompl & " (1, 1, 1, '1', 'ATIVO', 'ATIVO', null, null, 1, 0, '01', 2, null, 0, 'N', 0, '', convert(datetime,'23/05/2014 13:45:07',103), '0', '') "
        ' Style 103 in convert makes SQL Server read the date text as day/month/year, whatever the
        ' session language. The tenth value, PlanoConta, is 0 on every row of Cods 1 to 37 and
        ' becomes 1 at the liability root.
        sSQL = sSQL & sSQLCompl & " (2, 1, 2, '1.1', 'ATIVO CIRCULANTE', 'ATIVO CIRCULANTE', null, null, 2, 0, '01', 2, null, 0, 'N', 1, '', convert(datetime,'23/05/2014 13:45:16',103), '0', '') "
        ' DISPONIVEL is the level-3 parent of the level-4 groups 4, 6, 7, 8, 9, 11, 13, 19 and 20,
        ' each of which names 3 as its CodContaPai.
        sSQL = sSQL & sSQLCompl & " (3, 1, 3, '1.1.1', 'DISPONIVEL', 'DISPONIVEL', null, null, 3, 0, '01', 2, null, 0, 'N', 2, '', convert(datetime,'23/05/2014 13:45:23',103), '0', '') "
        ' CAIXA GERAL is a level-4 group whose only child by CodContaPai is Cod 5.
        sSQL = sSQL & sSQLCompl & " (4, 1, 4, '1.1.1.01', 'CAIXA GERAL', 'CAIXA GERAL', null, null, 4, 0, '01', 2, null, 0, 'N', 3, '', convert(datetime,'23/05/2014 13:45:44',103), '0', '') "
        ' First level-5 row, so TipoAnalize is 1. Invoice mappings above post the net value to
        ' this Cod 5.
        sSQL = sSQL & sSQLCompl & " (5, 1, 5, '1.1.1.01.01', 'CAIXA', 'CAIXA', null, null, 5, 0, '01', 2, null, 1, 'B', 4, '', convert(datetime,'23/05/2014 14:01:32',103), '1', '') "
        ' BANCOS CONTA MOVIMENTO has no child by CodContaPai. Cod 252 BANCOS ('1.1.1.02.01') falls
        ' under it by Conta only, with a null parent.
        sSQL = sSQL & sSQLCompl & " (6, 1, 6, '1.1.1.02', 'BANCOS CONTA MOVIMENTO', 'BANCOS CONTA MOVIMENTO', null, null, 4, 0, '01', 2, null, 0, 'N', 3, '', convert(datetime,'23/05/2014 14:02:32',103), '0', '') "
        ' No level-5 row sits under APLICACOES FINANCEIRAS, by CodContaPai or by Conta.
        sSQL = sSQL & sSQLCompl & " (7, 1, 7, '1.1.1.03', 'APLICACOES FINANCEIRAS', 'APLICACOES FINANCEIRAS', null, null, 4, 0, '01', 2, null, 0, 'N', 3, '', convert(datetime,'23/05/2014 14:02:49',103), '0', '') "
        ' CLIENTES is a grouping row with subgrupo 'C'. Its level-5 row, Cod 250 CLIENTES
        ' DIVERSOS, is tied to it only by Conta '1.1.1.04.01'.
        sSQL = sSQL & sSQLCompl & " (8, 1, 8, '1.1.1.04', 'CLIENTES', 'CLIENTES', null, null, 4, 0, '01', 2, null, 0, 'C', 3, '', convert(datetime,'23/05/2014 14:02:57',103), '0', '') "
        ' Cod 9 and its child 10 share this description, so a search by Descricao finds both; only
        ' Conta and GrauConta tell them apart.
        sSQL = sSQL & sSQLCompl & " (9, 1, 9, '1.1.1.05', 'CHEQUES A RECEBER', 'CHEQUES A RECEBER', null, null, 4, 0, '01', 2, null, 0, 'C', 3, '', convert(datetime,'23/05/2014 13:47:18',103), '0', '') "
        ' BloquearLancamentosFinanceiro, the nineteenth value, is a quoted '0' or '1' and is set
        ' per row: this level-5 row has '1' while its parent, Cod 9, has '0'.
        sSQL = sSQL & sSQLCompl & " (10, 1, 10, '1.1.1.05.01', 'CHEQUES A RECEBER', 'CHEQUES A RECEBER', null, null, 5, 0, '01', 2, null, 1, 'C', 9, '', convert(datetime,'23/05/2014 14:08:03',103), '1', '') "
        ' Rows with TipoConta '0' also have an empty NomeGrupoDespesa, a null date and a null
        ' BloquearLancamentosFinanceiro. The other rows fill all three.
        sSQL = sSQL & sSQLCompl & " (11, 1, 11, '1.1.1.06', 'CREDITOS DE FUNCIONARIOS', '', null, null, 4, 0, '0', 0, null, 0, 'N', 3, '', null, null, '') "
        ' The parent is Cod 11, a TipoConta '0' row, yet this child has TipoConta '01' and a full
        ' set of values, so a row does not inherit TipoConta from its parent.
        sSQL = sSQL & sSQLCompl & " (12, 1, 12, '1.1.1.06.01', 'ADIANTAMENTO DE SALARIOS', 'ADIANTAMENTO DE SALARIOS', null, null, 5, 0, '01', 1, null, 1, 'C', 11, '', convert(datetime,'23/05/2014 14:57:16',103), '0', '') "
        ' Parent of the five rows 14 to 18 by CodContaPai, and of Cod 266 ('1.1.1.07.06') by Conta
        ' only.
        sSQL = sSQL & sSQLCompl & " (13, 1, 13, '1.1.1.07', 'IMPOSTOS A RECUPERAR', 'IMPOSTOS A RECUPERAR', null, null, 4, 0, '01', 2, null, 0, 'N', 3, '', convert(datetime,'23/05/2014 14:08:41',103), '1', '') "
        ' The last Conta segment has two digits, as NrGrau5 = 2 in the plan row requires: '01',
        ' not '1'.
        sSQL = sSQL & sSQLCompl & " (14, 1, 14, '1.1.1.07.01', 'COFINS A RECUPERAR', 'COFINS A RECUPERAR', null, null, 5, 0, '01', 2, null, 1, 'C', 13, '', convert(datetime,'23/05/2014 14:08:47',103), '1', '') "
        ' CSLL A RECUPERAR, like each of its siblings 14 to 18, has BloquearLancamentosFinanceiro
        ' '1' and subgrupo 'C'.
        sSQL = sSQL & sSQLCompl & " (15, 1, 15, '1.1.1.07.02', 'CSLL A RECUPERAR', 'CSLL A RECUPERAR', null, null, 5, 0, '01', 2, null, 1, 'C', 13, '', convert(datetime,'23/05/2014 14:09:08',103), '1', '') "
        ' Cod 16 is the debit side of the ICMS legs on the purchase invoice mappings.
        sSQL = sSQL & sSQLCompl & " (16, 1, 16, '1.1.1.07.03', 'ICMS A COMPENSAR', 'ICMS A COMPENSAR', null, null, 5, 0, '01', 2, null, 1, 'C', 13, '', convert(datetime,'23/05/2014 14:09:14',103), '1', '') "
        ' No invoice mapping points at IRRF A COMPENSAR. Of the children of 13, the mappings use
        ' only Cod 16.
        sSQL = sSQL & sSQLCompl & " (17, 1, 17, '1.1.1.07.04', 'IRRF A COMPENSAR', 'IRRF A COMPENSAR', null, null, 5, 0, '01', 2, null, 1, 'C', 13, '', convert(datetime,'23/05/2014 14:10:05',103), '1', '') "
        ' Last child of 13 by CodContaPai. Cod 266 follows as segment '06' by Conta only.
        sSQL = sSQL & sSQLCompl & " (18, 1, 18, '1.1.1.07.05', 'PIS A RECUPERAR', 'PIS A RECUPERAR', null, null, 5, 0, '01', 2, null, 1, 'C', 13, '', convert(datetime,'23/05/2014 14:21:14',103), '1', '') "
        ' ADIANTAMENTO A FORNECEDORES is a level-4 group. Its one child, Cod 270 at the end of the
        ' script, names 19 as CodContaPai.
        sSQL = sSQL & sSQLCompl & " (19, 1, 19, '1.1.1.08', 'ADIANTAMENTO A FORNECEDORES', 'ADIANTAMENTO A FORNECEDORES', null, null, 4, 0, '01', 0, null, 0, 'C', 3, '', convert(datetime,'23/05/2014 14:21:38',103), '0', '') "
        ' ESTOQUES is a TipoConta '0' row that still has a child, Cod 21. A null date and a null
        ' BloquearLancamentosFinanceiro do not stop a row from being a parent.
        sSQL = sSQL & sSQLCompl & " (20, 1, 20, '1.1.1.09', 'ESTOQUES', '', null, null, 4, 0, '0', 0, null, 0, 'N', 3, '', null, null, '') "
        ' Only child of 20, and the only level-5 row under ESTOQUES.
        sSQL = sSQL & sSQLCompl & " (21, 1, 21, '1.1.1.09.01', 'ESTOQUES DE MERCADORIAS', 'ESTOQUES DE MERCADORIAS', null, null, 5, 0, '01', 2, null, 1, 'C', 20, '', convert(datetime,'23/05/2014 14:24:11',103), '1', '') "
        ' Level-2 row under the asset root, parent of the two level-3 rows 23 and 24.
        sSQL = sSQL & sSQLCompl & " (22, 1, 22, '1.2', 'ATIVO REALIZAVEL A LONGO PRAZO', 'ATIVO REALIZAVEL A LONGO PRAZO', null, null, 2, 0, '01', 2, null, 0, 'N', 1, '', convert(datetime,'23/05/2014 14:22:22',103), '1', '') "
        ' A TipoConta '0' level-3 row with no rows beneath it, by CodContaPai or by Conta.
        sSQL = sSQL & sSQLCompl & " (23, 1, 23, '1.2.1', 'APLICACOES FINANCEIRAS', '', null, null, 3, 0, '0', 0, null, 0, 'N', 22, '', null, null, '') "
        ' Chain 24 > 25 > 26 is the only path to level 5 under '1.2'.
        sSQL = sSQL & sSQLCompl & " (24, 1, 24, '1.2.2', 'IMOBILIZADO EM ANDAMENTO', 'IMOBILIZADO EM ANDAMENTO', null, null, 3, 0, '01', 2, null, 0, 'N', 22, '', convert(datetime,'23/05/2014 14:24:26',103), '1', '') "
        ' CONSORCIOS EM ANDAMENTO groups one level-5 row, Cod 26.
        sSQL = sSQL & sSQLCompl & " (25, 1, 25, '1.2.2.01', 'CONSORCIOS EM ANDAMENTO', 'CONSORCIOS EM ANDAMENTO', null, null, 4, 0, '01', 2, null, 0, 'N', 24, '', convert(datetime,'23/05/2014 14:24:41',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (26, 1, 26, '1.2.2.01.01', 'CONSORCIOS', 'CONSORCIOS', null, null, 5, 0, '01', 0, null, 1, 'C', 25, '', convert(datetime,'23/05/2014 14:24:51',103), '0', '') "
        ' ATIVO PERMANENTE has the level-3 children 28 and 29. Like 28 INVESTIMENTOS, which has
        ' nothing under it, it is a TipoConta '0' row.
        sSQL = sSQL & sSQLCompl & " (27, 1, 27, '1.3', 'ATIVO PERMANENTE', '', null, null, 2, 0, '0', 0, null, 0, 'N', 1, '', null, null, '') "
        sSQL = sSQL & sSQLCompl & " (28, 1, 28, '1.3.1', 'INVESTIMENTOS', '', null, null, 3, 0, '0', 0, null, 0, 'N', 27, '', null, null, '') "
        ' The grouping rows under IMOBILIZADO point their CodContaPai at 29, and level-5 rows
        ' point at their level-4 row. A parent can be any earlier or later Cod, not only the row
        ' just before.
        sSQL = sSQL & sSQLCompl & " (29, 1, 29, '1.3.2', 'IMOBILIZADO', '', null, null, 3, 0, '0', 0, null, 0, 'N', 27, '', null, null, '') "
        sSQL = sSQL & sSQLCompl & " (30, 1, 30, '1.3.2.01', 'IMOVEIS', '', null, null, 4, 0, '0', 0, null, 0, 'N', 29, '', null, null, '') "
        sSQL = sSQL & sSQLCompl & " (31, 1, 31, '1.3.2.01.01', 'TERRENOS', 'TERRENOS', null, null, 5, 0, '01', 0, null, 1, 'C', 30, '', convert(datetime,'23/05/2014 14:25:18',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (32, 1, 32, '1.3.2.01.02', 'MARCAS E PATENTES', 'MARCAS E PATENTES', null, null, 5, 0, '01', 0, null, 1, 'C', 30, '', convert(datetime,'23/05/2014 14:25:30',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (33, 1, 33, '1.3.2.02', 'OUTROS BENS', '', null, null, 4, 0, '0', 0, null, 0, 'N', 29, '', null, null, '') "
        sSQL = sSQL & sSQLCompl & " (34, 1, 34, '1.3.2.03.01', '(-) DAC VEICULOS', '(-) DAC VEICULOS', null, null, 5, 0, '01', 2, null, 1, 'C', 37, '', convert(datetime,'23/05/2014 14:25:51',103), '1', '') "
        ' Child of 33 as segment '02'. 36 takes '03', and 268 takes '04' by Conta only.
        sSQL = sSQL & sSQLCompl & " (35, 1, 35, '1.3.2.02.02', 'AMPLIFICADOR P/ ANTENA 2.4MHZ', 'AMPLIFICADOR P/ ANTENA 2.4MHZ', null, null, 5, 0, '01', 2, null, 1, 'C', 33, '', convert(datetime,'23/05/2014 14:26:12',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (36, 1, 36, '1.3.2.02.03', 'VEICULOS', 'VEICULOS', null, null, 5, 0, '01', 0, null, 1, 'C', 33, '', convert(datetime,'23/05/2014 14:26:21',103), '0', '') "
        ' DEPRECIACOES ACUMULADAS has one child, Cod 34, which is inserted before it.
        sSQL = sSQL & sSQLCompl & " (37, 1, 37, '1.3.2.03', 'DEPRECIACOES ACUMULADAS', 'DEPRECIACOES ACUMULADAS', null, null, 4, 0, '01', 0, null, 0, 'N', 29, '', convert(datetime,'23/05/2014 14:26:28',103), '0', '') "
        ' Liability root. TipoConta '02' is used under '2' except for the equity branch '2.4',
        ' which uses '03'.
        sSQL = sSQL & sSQLCompl & " (38, 1, 38, '2', 'PASSIVO', 'PASSIVO', null, null, 1, 1, '02', 2, null, 0, 'N', 0, '', convert(datetime,'23/05/2014 14:30:30',103), '0', '') "
        ' Level-2 '2.1', parent of five level-3 groups: 40, 43, 66 and 70 by CodContaPai, and 258
        ' ('2.1.5') by Conta only.
        sSQL = sSQL & sSQLCompl & " (39, 1, 39, '2.1', 'PASSIVO CIRCULANTE', 'PASSIVO CIRCULANTE', null, null, 2, 1, '02', 2, null, 0, 'C', 38, '', convert(datetime,'23/05/2014 14:35:19',103), '1', '') "
        ' Level-3 FORNECEDORES, with children 41 and 42.
        sSQL = sSQL & sSQLCompl & " (40, 1, 40, '2.1.1', 'FORNECEDORES', 'FORNECEDORES', null, null, 3, 1, '02', 2, null, 0, 'C', 39, '', convert(datetime,'23/05/2014 14:35:12',103), '1', '') "
        ' Cod 41 shares its description with Cod 251 ('2.1.1.01.01'), the level-5 row under it by
        ' Conta. The purchase invoice mappings credit 251, not this grouping row.
        sSQL = sSQL & sSQLCompl & " (41, 1, 41, '2.1.1.01', 'FORNECEDORES DE MERCADORIAS', 'FORNECEDORES DE MERCADORIAS', null, null, 4, 1, '02', 2, null, 0, 'C', 40, '', convert(datetime,'23/05/2014 14:35:07',103), '1', '') "
        ' Cod 267 ('2.1.1.02.01') is the level-5 row under this group by Conta, and it has the
        ' same description.
        sSQL = sSQL & sSQLCompl & " (42, 1, 42, '2.1.1.02', 'OUTROS FORNECEDORES', 'OUTROS FORNECEDORES', null, null, 4, 1, '02', 2, null, 0, 'C', 40, '', convert(datetime,'23/05/2014 14:30:58',103), '0', '') "
        ' Level-3 group with three level-4 children: 44, 55 and 61.
        sSQL = sSQL & sSQLCompl & " (43, 1, 43, '2.1.2', 'OBRIGACOES A RECOLHER', 'OBRIGACOES A RECOLHER', null, null, 3, 1, '02', 2, null, 0, 'N', 39, '', convert(datetime,'23/05/2014 14:31:05',103), '0', '') "
        ' Parent of ten level-5 tax rows, 45 to 54, whose last segments run '01' to '10'.
        sSQL = sSQL & sSQLCompl & " (44, 1, 44, '2.1.2.01', 'OBRIGACOES FISCAIS A RECOLHER', 'OBRIGACOES FISCAIS A RECOLHER', null, null, 4, 1, '02', 2, null, 0, 'N', 43, '', convert(datetime,'23/05/2014 14:31:11',103), '0', '') "
        ' This row and the nine after it are siblings under 44. They differ only in Cod, Conta,
        ' description and timestamp.
        sSQL = sSQL & sSQLCompl & " (45, 1, 45, '2.1.2.01.01', 'COFINS A RECOLHER', 'COFINS A RECOLHER', null, null, 5, 1, '02', 2, null, 1, 'C', 44, '', convert(datetime,'23/05/2014 14:31:28',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (46, 1, 46, '2.1.2.01.02', 'CORE - CONS.REG.REPR.COMERC.RS', 'CORE - CONS.REG.REPR.COMERC.RS', null, null, 5, 1, '02', 2, null, 1, 'C', 44, '', convert(datetime,'23/05/2014 14:31:36',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (47, 1, 47, '2.1.2.01.03', 'CSLL A RECOLHER', 'CSLL A RECOLHER', null, null, 5, 1, '02', 2, null, 1, 'C', 44, '', convert(datetime,'23/05/2014 14:31:43',103), '1', '') "
        ' Cod 48 is the credit side of the ICMS legs on the sale invoice mappings.
        sSQL = sSQL & sSQLCompl & " (48, 1, 48, '2.1.2.01.04', 'ICMS A RECOLHER', 'ICMS A RECOLHER', null, null, 5, 1, '02', 2, null, 1, 'C', 44, '', convert(datetime,'23/05/2014 14:31:50',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (49, 1, 49, '2.1.2.01.05', 'IRPJ A RECOLHER', 'IRPJ A RECOLHER', null, null, 5, 1, '02', 2, null, 1, 'C', 44, '', convert(datetime,'23/05/2014 14:31:59',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (50, 1, 50, '2.1.2.01.06', 'IRRF A RECOLHER', 'IRRF A RECOLHER', null, null, 5, 1, '02', 2, null, 1, 'C', 44, '', convert(datetime,'23/05/2014 14:32:06',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (51, 1, 51, '2.1.2.01.07', 'ISSQN A RECOLHER', 'ISSQN A RECOLHER', null, null, 5, 1, '02', 2, null, 1, 'C', 44, '', convert(datetime,'23/05/2014 14:32:12',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (52, 1, 52, '2.1.2.01.08', 'OUTROS TRIBUTOS A RECOLHER', 'OUTROS TRIBUTOS A RECOLHER', null, null, 5, 1, '02', 2, null, 1, 'C', 44, '', convert(datetime,'23/05/2014 14:32:20',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (53, 1, 53, '2.1.2.01.09', 'PIS A RECOLHER', 'PIS A RECOLHER', null, null, 5, 1, '02', 2, null, 1, 'C', 44, '', convert(datetime,'23/05/2014 14:32:29',103), '1', '') "
        ' Last of the ten rows under 44. NrGrau5 = 2 leaves room for segments up to '99', so a new
        ' sibling would take '11'.
        sSQL = sSQL & sSQLCompl & " (54, 1, 54, '2.1.2.01.10', 'SIMPLES A PAGAR', 'SIMPLES A PAGAR', null, null, 5, 1, '02', 2, null, 1, 'C', 44, '', convert(datetime,'23/05/2014 14:32:35',103), '1', '') "
        ' Level-4 group for social obligations, parent of 56 to 60.
        sSQL = sSQL & sSQLCompl & " (55, 1, 55, '2.1.2.02', 'OBRIGACOES SOCIAIS A RECOLHER', 'OBRIGACOES SOCIAIS A RECOLHER', null, null, 4, 1, '02', 2, null, 0, 'N', 43, '', convert(datetime,'23/05/2014 14:32:41',103), '1', '') "
        ' The children 56 to 60 of Cod 55 repeat the value pattern of 45 to 54.
        sSQL = sSQL & sSQLCompl & " (56, 1, 56, '2.1.2.02.01', 'CONTRIBUICAO SINDICAL A RECOLH', 'CONTRIBUICAO SINDICAL A RECOLH', null, null, 5, 1, '02', 2, null, 1, 'C', 55, '', convert(datetime,'23/05/2014 14:32:47',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (57, 1, 57, '2.1.2.02.02', 'FGTS A RECOLHER', 'FGTS A RECOLHER', null, null, 5, 1, '02', 2, null, 1, 'C', 55, '', convert(datetime,'23/05/2014 14:32:53',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (58, 1, 58, '2.1.2.02.03', 'INSS A RECOLHER', 'INSS A RECOLHER', null, null, 5, 1, '02', 2, null, 1, 'C', 55, '', convert(datetime,'23/05/2014 14:32:59',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (59, 1, 59, '2.1.2.02.04', 'PRO-LABORE A PAGAR', 'PRO-LABORE A PAGAR', null, null, 5, 1, '02', 2, null, 1, 'C', 55, '', convert(datetime,'23/05/2014 14:33:05',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (60, 1, 60, '2.1.2.02.05', 'SALARIOS A PAGAR', 'SALARIOS A PAGAR', null, null, 5, 1, '02', 2, null, 1, 'C', 55, '', convert(datetime,'23/05/2014 14:33:11',103), '1', '') "
        ' Parent of 62 to 65 by CodContaPai, and of 263 ('2.1.2.03.05') by Conta only.
        sSQL = sSQL & sSQLCompl & " (61, 1, 61, '2.1.2.03', 'OUTRAS OBRIGACOES A PAGAR', 'OUTRAS OBRIGACOES A PAGAR', null, null, 4, 1, '02', 2, null, 0, 'N', 43, '', convert(datetime,'23/05/2014 14:33:20',103), '1', '') "
        ' 62 to 65 under 61 carry BloquearLancamentosFinanceiro '1', as 263 does.
        sSQL = sSQL & sSQLCompl & " (62, 1, 62, '2.1.2.03.01', 'AGUA E SANEAMENTO A PAGAR', 'AGUA E SANEAMENTO A PAGAR', null, null, 5, 1, '02', 2, null, 1, 'C', 61, '', convert(datetime,'23/05/2014 14:36:14',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (63, 1, 63, '2.1.2.03.02', 'ENERGIA ELETRICA A PAGAR', 'ENERGIA ELETRICA A PAGAR', null, null, 5, 1, '02', 2, null, 1, 'C', 61, '', convert(datetime,'23/05/2014 14:36:21',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (64, 1, 64, '2.1.2.03.03', 'PREMIOS DE SEGUROS', 'PREMIOS DE SEGUROS', null, null, 5, 1, '02', 2, null, 1, 'C', 61, '', convert(datetime,'23/05/2014 14:33:46',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (65, 1, 65, '2.1.2.03.04', 'TELEFONIA E INTERNET A PAGAR', 'TELEFONIA E INTERNET A PAGAR', null, null, 5, 1, '02', 2, null, 1, 'C', 61, '', convert(datetime,'23/05/2014 14:33:53',103), '1', '') "
        ' PROVISOES appears at level 3 (66) and level 4 (67) with the same description; only Conta
        ' and GrauConta tell them apart.
        sSQL = sSQL & sSQLCompl & " (66, 1, 66, '2.1.3', 'PROVISOES', 'PROVISOES', null, null, 3, 1, '02', 2, null, 0, 'N', 39, '', convert(datetime,'23/05/2014 14:33:58',103), '1', '') "
        ' Parent of the two level-5 provision rows 68 and 69.
        sSQL = sSQL & sSQLCompl & " (67, 1, 67, '2.1.3.01', 'PROVISOES', 'PROVISOES', null, null, 4, 1, '02', 2, null, 0, 'N', 66, '', convert(datetime,'23/05/2014 14:34:04',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (68, 1, 68, '2.1.3.01.01', '13o SALARIO A PAGAR', '13o SALARIO A PAGAR', null, null, 5, 1, '02', 2, null, 1, 'C', 67, '', convert(datetime,'23/05/2014 14:34:10',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (69, 1, 69, '2.1.3.01.02', 'FERIAS E ADIC.1/3FER A PAGAR', 'FERIAS E ADIC.1/3FER A PAGAR', null, null, 5, 1, '02', 2, null, 1, 'C', 67, '', convert(datetime,'23/05/2014 14:34:19',103), '1', '') "
        ' Level-3 ADIANTAMENTOS, with the two level-4 children 71 and 73.
        sSQL = sSQL & sSQLCompl & " (70, 1, 70, '2.1.4', 'ADIANTAMENTOS', 'ADIANTAMENTOS', null, null, 3, 1, '02', 2, null, 0, 'N', 39, '', convert(datetime,'23/05/2014 14:34:57',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (71, 1, 71, '2.1.4.01', 'ADIANTAMENTOS DE COMISSOES', 'ADIANTAMENTOS DE COMISSOES', null, null, 4, 1, '02', 2, null, 0, 'N', 70, '', convert(datetime,'23/05/2014 14:37:02',103), '1', '') "
        ' TipoDespesa, the twelfth value, is 0 here while its parent, Cod 71, has 2. The value is
        ' set per row, not inherited.
        sSQL = sSQL & sSQLCompl & " (72, 1, 72, '2.1.4.01.01', 'ADIANTAMENTO DE COMISSOES', 'ADIANTAMENTO DE COMISSOES', null, null, 5, 1, '02', 0, null, 1, 'C', 71, '', convert(datetime,'23/05/2014 14:37:26',103), '0', '') "
        ' ADIANTAMENTOS DE CLIENTES has no child by CodContaPai. Cods 261 and 262 ('2.1.4.02.01'
        ' and '2.1.4.02.02') fall under it by Conta.
        sSQL = sSQL & sSQLCompl & " (73, 1, 73, '2.1.4.02', 'ADIANTAMENTOS DE CLIENTES', 'ADIANTAMENTOS DE CLIENTES', null, null, 4, 1, '02', 0, null, 0, 'C', 70, '', convert(datetime,'23/05/2014 14:37:38',103), '0', '') "
        ' Level-2 long-term liabilities, parent of 75 and 78.
        sSQL = sSQL & sSQLCompl & " (74, 1, 74, '2.2', 'PASSIVO EXIGIVEL A LONGO PRAZO', 'PASSIVO EXIGIVEL A LONGO PRAZO', null, null, 2, 1, '02', 0, null, 0, 'N', 38, '', convert(datetime,'23/05/2014 14:37:47',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (75, 1, 75, '2.2.1', 'EMPRESTIMOS E FINANCIAMENTOS', 'EMPRESTIMOS E FINANCIAMENTOS', null, null, 3, 1, '02', 0, null, 0, 'N', 74, '', convert(datetime,'23/05/2014 14:37:58',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (76, 1, 76, '2.2.1.01', 'EMPRESTIMOS E FINANCIAMENTOS', 'EMPRESTIMOS E FINANCIAMENTOS', null, null, 4, 1, '02', 0, null, 0, 'N', 75, '', convert(datetime,'23/05/2014 14:38:07',103), '1', '') "
        ' The only level-5 row under '2.2'. Group 78 has none.
        sSQL = sSQL & sSQLCompl & " (77, 1, 77, '2.2.1.01.01', 'EMPRESTIMOS DE MUTUO', 'EMPRESTIMOS DE MUTUO', null, null, 5, 1, '02', 0, null, 1, 'C', 76, '', convert(datetime,'23/05/2014 14:38:15',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (78, 1, 78, '2.2.2', 'OBRIGACOES FISCAIS', 'OBRIGACOES FISCAIS', null, null, 3, 1, '02', 0, null, 0, 'N', 74, '', convert(datetime,'23/05/2014 14:38:30',103), '0', '') "
        ' A TipoConta '0' level-2 row with nothing beneath it.
        sSQL = sSQL & sSQLCompl & " (79, 1, 79, '2.3', 'RESULTADO DE EXERC. FUTUROS', '', null, null, 2, 1, '0', 0, null, 0, 'N', 38, '', null, null, '') "
        ' Equity branch. It sits under the liability root by CodContaPai (38) but carries
        ' TipoConta '03'.
        sSQL = sSQL & sSQLCompl & " (80, 1, 80, '2.4', 'PATRIMONIO LIQUIDO', 'PATRIMONIO LIQUIDO', null, null, 2, 1, '03', 0, null, 0, 'N', 38, '', convert(datetime,'23/05/2014 14:38:45',103), '0', '') "
        ' Parent of the two level-4 groups 82 and 85.
        sSQL = sSQL & sSQLCompl & " (81, 1, 81, '2.4.1', 'CAPITAL SOCIAL', 'CAPITAL SOCIAL', null, null, 3, 1, '03', 2, null, 0, 'N', 80, '', convert(datetime,'23/05/2014 14:38:55',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (82, 1, 82, '2.4.1.01', 'CAPITAL SOCIAL', 'CAPITAL SOCIAL', null, null, 4, 1, '03', 2, null, 0, 'N', 81, '', convert(datetime,'23/05/2014 14:39:01',103), '0', '') "
        ' BloquearLancamentosFinanceiro differs between the two capital rows: '1' here and '0' on
        ' Cod 84.
        sSQL = sSQL & sSQLCompl & " (83, 1, 83, '2.4.1.01.01', 'CAPITAL SOCIAL A INTEGRALIZAR', 'CAPITAL SOCIAL A INTEGRALIZAR', null, null, 5, 1, '03', 2, null, 1, 'C', 82, '', convert(datetime,'23/05/2014 14:39:11',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (84, 1, 84, '2.4.1.01.02', 'CAPITAL SOCIAL INTEGRALIZADO', 'CAPITAL SOCIAL INTEGRALIZADO', null, null, 5, 1, '03', 0, null, 1, 'C', 82, '', convert(datetime,'23/05/2014 14:39:26',103), '0', '') "
        ' Level-4 LUCROS OU PREJUIZOS ACUMULADOS under 81, with the same-named level-5 child 86.
        sSQL = sSQL & sSQLCompl & " (85, 1, 85, '2.4.1.02', 'LUCROS OU PREJUIZOS ACUMULADOS', 'LUCROS OU PREJUIZOS ACUMULADOS', null, null, 4, 1, '03', 0, null, 0, 'N', 81, '', convert(datetime,'23/05/2014 14:39:37',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (86, 1, 86, '2.4.1.02.01', 'LUCROS OU PREJUIZOS ACUMULADOS', 'LUCROS OU PREJUIZOS ACUMULADOS', null, null, 5, 1, '03', 0, null, 1, 'C', 85, '', convert(datetime,'23/05/2014 14:39:43',103), '1', '') "
        ' Result root. Every row under '3' has TipoConta '04'. The income-statement 'P' links
        ' point to groups in this branch.
        sSQL = sSQL & sSQLCompl & " (87, 1, 87, '3', 'CONTAS DE RESULTADO', 'CONTAS DE RESULTADO', null, null, 1, 1, '04', 0, null, 0, 'N', 0, '', convert(datetime,'23/05/2014 14:39:57',103), '1', '') "
        ' Level-2 RECEITA LIQUIDA, parent of 89 and 100. TipoDespesa is 3 on every row from 88 to
        ' 99 except 97, which has 2, and 0 under 100.
        sSQL = sSQL & sSQLCompl & " (88, 1, 88, '3.1', 'RECEITA LIQUIDA', 'RECEITA LIQUIDA', null, null, 2, 1, '04', 3, null, 0, 'N', 87, '', convert(datetime,'23/05/2014 14:40:23',103), '1', '') "
        ' Parent of four level-4 groups, each linked to the income statement: 90, 93 and 98 feed
        ' item 1, and 96 feeds item 2.
        sSQL = sSQL & sSQLCompl & " (89, 1, 89, '3.1.1', 'RECEITA BRUTA', 'RECEITA BRUTA', null, null, 3, 1, '04', 3, null, 0, 'N', 88, '', convert(datetime,'23/05/2014 14:40:32',103), '1', '') "
        ' Cod 90 feeds item 1 of the income statement, and its child 91 is the credit account for
        ' sale invoices.
        sSQL = sSQL & sSQLCompl & " (90, 1, 90, '3.1.1.01', 'VENDAS DE MERCADORIAS', 'VENDAS DE MERCADORIAS', null, null, 4, 1, '04', 3, null, 0, 'N', 89, '', convert(datetime,'23/05/2014 14:40:43',103), '0', '') "
        ' The sale invoice mappings credit this Cod in their Produto leg.
        sSQL = sSQL & sSQLCompl & " (91, 1, 91, '3.1.1.01.01', 'VENDAS A VISTA', 'VENDAS A VISTA', null, null, 5, 1, '04', 3, null, 1, 'N', 90, '', convert(datetime,'23/05/2014 14:44:19',103), '0', '') "
        ' No invoice mapping in this script names VENDAS A PRAZO; the sale mappings credit only
        ' 91.
        sSQL = sSQL & sSQLCompl & " (92, 1, 92, '3.1.1.01.02', 'VENDAS A PRAZO', 'VENDAS A PRAZO', null, null, 5, 1, '04', 3, null, 1, 'N', 90, '', convert(datetime,'23/05/2014 14:44:10',103), '0', '') "
        ' Linked to item 1 by link Cod 33.
        sSQL = sSQL & sSQLCompl & " (93, 1, 93, '3.1.1.02', 'SERVICOS PRESTADOS', 'SERVICOS PRESTADOS', null, null, 4, 1, '04', 3, null, 0, 'N', 89, '', convert(datetime,'23/05/2014 14:45:01',103), '0', '') "
        ' SERVICOS PRESTADOS appears at level 4 (93) and level 5 (94). The income-statement link
        ' points to 93.
        sSQL = sSQL & sSQLCompl & " (94, 1, 94, '3.1.1.02.01', 'SERVICOS PRESTADOS', 'SERVICOS PRESTADOS', null, null, 5, 1, '04', 3, null, 1, 'N', 93, '', convert(datetime,'23/05/2014 14:45:10',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (95, 1, 95, '3.1.1.02.02', 'OUTROS RECEBIMENTOS', 'OUTROS RECEBIMENTOS', null, null, 5, 1, '04', 3, null, 1, 'N', 93, '', convert(datetime,'23/05/2014 14:45:31',103), '0', '') "
        ' Linked to item 2 by link Cod 14. Its one child, 97, is the debit account of the return
        ' mapping, invoice Cod 25.
        sSQL = sSQL & sSQLCompl & " (96, 1, 96, '3.1.1.03', 'DEDUCOES DE VENDAS', 'DEDUCOES DE VENDAS', null, null, 4, 1, '04', 3, null, 0, 'N', 89, '', convert(datetime,'23/05/2014 14:45:45',103), '0', '') "
        ' TipoDespesa 2 and BloquearLancamentosFinanceiro '1' set this row apart from its revenue
        ' siblings, which have 3 and '0'.
        sSQL = sSQL & sSQLCompl & " (97, 1, 97, '3.1.1.03.01', 'DEVOLUCOES/CANCELAMENTOS', 'DEVOLUCOES/CANCELAMENTOS', null, null, 5, 1, '04', 2, null, 1, 'N', 96, '', convert(datetime,'23/05/2014 14:46:01',103), '1', '') "
        ' Linked to item 1 by link Cod 34.
        sSQL = sSQL & sSQLCompl & " (98, 1, 98, '3.1.1.04', 'OUTRAS RECEITAS', 'OUTRAS RECEITAS', null, null, 4, 1, '04', 3, null, 0, 'N', 89, '', convert(datetime,'23/05/2014 14:46:10',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (99, 1, 99, '3.1.1.04.01', 'RESSARCIMENTO DE DESPESAS', 'RESSARCIMENTO DE DESPESAS', null, null, 5, 1, '04', 3, null, 1, 'N', 98, '', convert(datetime,'23/05/2014 14:46:21',103), '0', '') "
        ' Level-3 IMPOSTOS, parent of the sale-tax group 101 and the service-tax group 105. Only
        ' 101 is linked to the income statement.
        sSQL = sSQL & sSQLCompl & " (100, 1, 100, '3.1.2', 'IMPOSTOS', 'IMPOSTOS', null, null, 3, 1, '04', 0, null, 0, 'N', 88, '', convert(datetime,'23/05/2014 14:46:32',103), '0', '') "
        ' Linked to item 4 by link Cod 15.
        sSQL = sSQL & sSQLCompl & " (101, 1, 101, '3.1.2.01', 'IMPOSTOS SOBRE VENDAS', 'IMPOSTOS SOBRE VENDAS', null, null, 4, 1, '04', 0, null, 0, 'N', 100, '', convert(datetime,'23/05/2014 14:46:41',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (102, 1, 102, '3.1.2.01.01', 'COFINS (VENDAS)', 'COFINS (VENDAS)', null, null, 5, 1, '04', 0, null, 1, 'N', 101, '', convert(datetime,'23/05/2014 14:46:53',103), '0', '') "
        ' Cod 103 is the debit side of the ICMS legs on sale invoices.
        sSQL = sSQL & sSQLCompl & " (103, 1, 103, '3.1.2.01.02', 'ICMS', 'ICMS', null, null, 5, 1, '04', 0, null, 1, 'N', 101, '', convert(datetime,'23/05/2014 14:47:48',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (104, 1, 104, '3.1.2.01.03', 'PIS (VENDAS)', 'PIS (VENDAS)', null, null, 5, 1, '04', 0, null, 1, 'N', 101, '', convert(datetime,'23/05/2014 14:47:57',103), '0', '') "
        ' IMPOSTOS SOBRE SERVICOS and its children 106 to 109 are named by no link row.
        sSQL = sSQL & sSQLCompl & " (105, 1, 105, '3.1.2.02', 'IMPOSTOS SOBRE SERVICOS', 'IMPOSTOS SOBRE SERVICOS', null, null, 4, 1, '04', 0, null, 0, 'N', 100, '', convert(datetime,'23/05/2014 14:48:05',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (106, 1, 106, '3.1.2.02.01', 'COFINS (SERVICO)', 'COFINS (SERVICO)', null, null, 5, 1, '04', 0, null, 1, 'N', 105, '', convert(datetime,'23/05/2014 14:48:12',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (107, 1, 107, '3.1.2.02.02', 'ISSQN', 'ISSQN', null, null, 5, 1, '04', 0, null, 1, 'N', 105, '', convert(datetime,'23/05/2014 14:48:27',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (108, 1, 108, '3.1.2.02.03', 'PIS (SERVICO)', 'PIS (SERVICO)', null, null, 5, 1, '04', 0, null, 1, 'N', 105, '', convert(datetime,'23/05/2014 14:48:34',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (109, 1, 109, '3.1.2.02.04', 'SIMPLES', 'SIMPLES', null, null, 5, 1, '04', 0, null, 1, 'N', 105, '', convert(datetime,'23/05/2014 14:48:41',103), '0', '') "
        ' Level-2 cost group. No link row names 110 or any row under it, by CodContaPai or by
        ' Conta.
        sSQL = sSQL & sSQLCompl & " (110, 1, 110, '3.2', 'CUSTO DAS MERCADORIAS E SERV.', 'CUSTO DAS MERCADORIAS E SERV.', null, null, 2, 1, '04', 0, null, 0, 'N', 87, '', convert(datetime,'23/05/2014 14:48:48',103), '0', '') "
        ' Level-3 row between 110 and the two level-4 groups 112 and 126.
        sSQL = sSQL & sSQLCompl & " (111, 1, 111, '3.2.1', 'CUSTO DAS MERCADORIAS E SERV', 'CUSTO DAS MERCADORIAS E SERV', null, null, 3, 1, '04', 0, null, 0, 'N', 110, '', convert(datetime,'23/05/2014 14:48:55',103), '0', '') "
        ' Level-4 CUSTO DAS MERCADORIAS, parent of the thirteen rows 113 to 125, and of 249 and
        ' 253 by Conta only.
        sSQL = sSQL & sSQLCompl & " (112, 1, 112, '3.2.1.01', 'CUSTO DAS MERCADORIAS', 'CUSTO DAS MERCADORIAS', null, null, 4, 1, '04', 0, null, 0, 'N', 111, '', convert(datetime,'23/05/2014 14:49:00',103), '0', '') "
        ' ALUGUEIS appears twice, here under 112 and as Cod 127 under 126. Both rows have
        ' TipoDespesa 1.
        sSQL = sSQL & sSQLCompl & " (113, 1, 113, '3.2.1.01.01', 'ALUGUEIS', 'ALUGUEIS', null, null, 5, 1, '04', 1, null, 1, 'N', 112, '', convert(datetime,'23/05/2014 14:49:11',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (114, 1, 114, '3.2.1.01.02', 'BONIFICACAO A CLIENTES', 'BONIFICACAO A CLIENTES', null, null, 5, 1, '04', 0, null, 1, 'N', 112, '', convert(datetime,'23/05/2014 14:49:30',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (115, 1, 115, '3.2.1.01.03', 'COFINS S/COMPRAS', 'COFINS S/COMPRAS', null, null, 5, 1, '04', 0, null, 1, 'N', 112, '', convert(datetime,'23/05/2014 14:49:37',103), '0', '') "
        ' Cod 116 is the debit side of the net value on purchase invoices.
        sSQL = sSQL & sSQLCompl & " (116, 1, 116, '3.2.1.01.04', 'COMPRA DE MERCADORIAS', 'COMPRA DE MERCADORIAS', null, null, 5, 1, '04', 0, null, 1, 'N', 112, '', convert(datetime,'23/05/2014 14:49:44',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (117, 1, 117, '3.2.1.01.05', 'CONDOMINIO E TAXAS DE IMOVEL', 'CONDOMINIO E TAXAS DE IMOVEL', null, null, 5, 1, '04', 0, null, 1, 'N', 112, '', convert(datetime,'23/05/2014 14:49:55',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (118, 1, 118, '3.2.1.01.06', 'DEVOLUCAO A FORNECEDORES', 'DEVOLUCAO A FORNECEDORES', null, null, 5, 1, '04', 0, null, 1, 'N', 112, '', convert(datetime,'23/05/2014 14:50:01',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (119, 1, 119, '3.2.1.01.07', 'EMBALAGENS', 'EMBALAGENS', null, null, 5, 1, '04', 0, null, 1, 'N', 112, '', convert(datetime,'23/05/2014 14:50:11',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (120, 1, 120, '3.2.1.01.08', 'ESTOQUE FINAL', 'ESTOQUE FINAL', null, null, 5, 1, '04', 0, null, 1, 'N', 112, '', convert(datetime,'23/05/2014 14:50:21',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (121, 1, 121, '3.2.1.01.09', 'ESTOQUE INICIAL', 'ESTOQUE INICIAL', null, null, 5, 1, '04', 0, null, 1, 'N', 112, '', convert(datetime,'23/05/2014 14:50:30',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (122, 1, 122, '3.2.1.01.10', 'FRETES SOBRE COMPRAS', 'FRETES SOBRE COMPRAS', null, null, 5, 1, '04', 0, null, 1, 'N', 112, '', convert(datetime,'23/05/2014 14:50:37',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (123, 1, 123, '3.2.1.01.11', 'ICMS - SUBSTITUICAO TRIBUTARIA', 'ICMS - SUBSTITUICAO TRIBUTARIA', null, null, 5, 1, '04', 0, null, 1, 'N', 112, '', convert(datetime,'23/05/2014 14:50:46',103), '0', '') "
        ' Cod 124 is the credit side of ICMS on purchases, and also the credit leg of the net
        ' value in invoice mapping Cod 3.
        sSQL = sSQL & sSQLCompl & " (124, 1, 124, '3.2.1.01.12', 'ICMS SOBRE COMPRAS', 'ICMS SOBRE COMPRAS', null, null, 5, 1, '04', 0, null, 1, 'N', 112, '', convert(datetime,'23/05/2014 14:50:53',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (125, 1, 125, '3.2.1.01.13', 'PIS S/COMPRAS', 'PIS S/COMPRAS', null, null, 5, 1, '04', 0, null, 1, 'N', 112, '', convert(datetime,'23/05/2014 14:51:05',103), '0', '') "
        ' Level-4 CUSTO DOS SERVICOS, parent of 127 to 132.
        sSQL = sSQL & sSQLCompl & " (126, 1, 126, '3.2.1.02', 'CUSTO DOS SERVICOS', 'CUSTO DOS SERVICOS', null, null, 4, 1, '04', 0, null, 0, 'N', 111, '', convert(datetime,'23/05/2014 14:51:16',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (127, 1, 127, '3.2.1.02.01', 'ALUGUEIS', 'ALUGUEIS', null, null, 5, 1, '04', 1, null, 1, 'N', 126, '', convert(datetime,'23/05/2014 14:51:26',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (128, 1, 128, '3.2.1.02.02', 'AQUISICAO DE SERVICOS', 'AQUISICAO DE SERVICOS', null, null, 5, 1, '04', 0, null, 1, 'N', 126, '', convert(datetime,'23/05/2014 14:51:39',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (129, 1, 129, '3.2.1.02.03', 'BONIFICACOES A CLIENTES', 'BONIFICACOES A CLIENTES', null, null, 5, 1, '04', 0, null, 1, 'N', 126, '', convert(datetime,'23/05/2014 14:51:49',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (130, 1, 130, '3.2.1.02.04', 'SUPRIMENTOS P/EXEC.DE SERVICOS', 'SUPRIMENTOS P/EXEC.DE SERVICOS', null, null, 5, 1, '04', 0, null, 1, 'N', 126, '', convert(datetime,'23/05/2014 14:51:56',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (131, 1, 131, '3.2.1.02.05', 'CONDOMINIO E TAXAS IMOVEL', 'CONDOMINIO E TAXAS IMOVEL', null, null, 5, 1, '04', 1, null, 1, 'N', 126, '', convert(datetime,'23/05/2014 14:52:07',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (132, 1, 132, '3.2.1.02.06', 'ESPECIALIZACAO TECNICA', 'ESPECIALIZACAO TECNICA', null, null, 5, 1, '04', 0, null, 1, 'N', 126, '', convert(datetime,'23/05/2014 14:52:15',103), '0', '') "
        ' Level-2 operating expenses, parent of the level-3 groups 134, 161 and 200. 134 is not
        ' linked itself, but its child 135 is (link Cod 12).
        sSQL = sSQL & sSQLCompl & " (133, 1, 133, '3.3', 'DESPESAS OPERACIONAIS', 'DESPESAS OPERACIONAIS', null, null, 2, 1, '04', 0, null, 0, 'N', 87, '', convert(datetime,'23/05/2014 14:52:21',103), '0', '') "
        ' Level-3 row with a single level-4 child, 135.
        sSQL = sSQL & sSQLCompl & " (134, 1, 134, '3.3.1', 'DESPESAS OPERACIONAIS', 'DESPESAS OPERACIONAIS', null, null, 3, 1, '04', 0, null, 0, 'N', 133, '', convert(datetime,'23/05/2014 14:52:28',103), '0', '') "
        ' Cod 135 is the group that feeds item 7 (personnel expenses).
        sSQL = sSQL & sSQLCompl & " (135, 1, 135, '3.3.1.01', 'DESPESAS COM PESSOAL', 'DESPESAS COM PESSOAL', null, null, 4, 1, '04', 0, null, 0, 'N', 134, '', convert(datetime,'23/05/2014 14:52:52',103), '0', '') "
        ' First of the level-5 rows under 135. Its siblings run to segment '25' (Cod 160), and Cod
        ' 264 takes '26' by Conta only.
        sSQL = sSQL & sSQLCompl & " (136, 1, 136, '3.3.1.01.01', '13o SALARIO', '13o SALARIO', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:53:19',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (137, 1, 137, '3.3.1.01.02', 'ABONO PECUNIARIO DE FERIAS', 'ABONO PECUNIARIO DE FERIAS', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:53:28',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (138, 1, 138, '3.3.1.01.03', 'ASSISTENCIA MEDICA', 'ASSISTENCIA MEDICA', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:53:42',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (139, 1, 139, '3.3.1.01.04', 'AVISO PREVIO INDENIZADO', 'AVISO PREVIO INDENIZADO', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:53:49',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (140, 1, 140, '3.3.1.01.05', 'DIFERENCA SALARIO FERIAS/DISSI', 'DIFERENCA SALARIO FERIAS/DISSI', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:53:55',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (141, 1, 141, '3.3.1.01.06', 'ESTAGIOS CONVENIADOS CIEE', 'ESTAGIOS CONVENIADOS CIEE', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:54:01',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (142, 1, 142, '3.3.1.01.07', 'FERIAS', 'FERIAS', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:54:06',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (143, 1, 143, '3.3.1.01.08', 'FERIAS - ADICIONAL DE 1/3', 'FERIAS - ADICIONAL DE 1/3', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:54:13',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (144, 1, 144, '3.3.1.01.09', 'FGTS', 'FGTS', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:54:19',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (145, 1, 145, '3.3.1.01.10', 'FGTS - CONTRIBUICAO SOCIAL', 'FGTS - CONTRIBUICAO SOCIAL', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:54:26',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (146, 1, 146, '3.3.1.01.11', 'FGTS - MULTA DE 40%', 'FGTS - MULTA DE 40%', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:54:31',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (147, 1, 147, '3.3.1.01.12', 'HORAS EXTRAS E ADICIONAIS', 'HORAS EXTRAS E ADICIONAIS', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:54:36',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (148, 1, 148, '3.3.1.01.13', 'INDENIZACOES / RESCISOES', 'INDENIZACOES / RESCISOES', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:54:43',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (149, 1, 149, '3.3.1.01.14', 'INSS', 'INSS', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:54:48',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (150, 1, 150, '3.3.1.01.15', 'LUCROS DISTRIBUIDOS AOS SOCIOS', 'LUCROS DISTRIBUIDOS AOS SOCIOS', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:54:54',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (151, 1, 151, '3.3.1.01.16', 'PREMIOS E GRATIFICACOES', 'PREMIOS E GRATIFICACOES', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:54:59',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (152, 1, 152, '3.3.1.01.17', 'PRO-LABORE', 'PRO-LABORE', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:55:05',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (153, 1, 153, '3.3.1.01.18', 'PROG.CONTR.E MANUT.SAUDE OCUP.', 'PROG.CONTR.E MANUT.SAUDE OCUP.', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:55:13',103), '0', '') "
        ' The two provision rows, 154 and 155, have BloquearLancamentosFinanceiro '1'; every other
        ' child of 135 from 136 to 160 has '0'.
        sSQL = sSQL & sSQLCompl & " (154, 1, 154, '3.3.1.01.19', 'PROVISAO PARA 13 SALARIO', 'PROVISAO PARA 13 SALARIO', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:55:32',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (155, 1, 155, '3.3.1.01.20', 'PROVISAO PARA FERIAS E 1/3', 'PROVISAO PARA FERIAS E 1/3', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:55:41',103), '1', '') "
        ' SALARIOS is the only child of 135 with TipoDespesa 1.
        sSQL = sSQL & sSQLCompl & " (156, 1, 156, '3.3.1.01.21', 'SALARIOS', 'SALARIOS', null, null, 5, 1, '04', 1, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:56:44',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (157, 1, 157, '3.3.1.01.22', 'SEGUROS DE PESSOAL', 'SEGUROS DE PESSOAL', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:56:08',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (158, 1, 158, '3.3.1.01.23', 'TREINAMENTO DE PESSOAL', 'TREINAMENTO DE PESSOAL', null, null, 5, 1, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:56:29',103), '0', '') "
        ' PlanoConta, the tenth value, is 0 from this row on. The earlier children of 135 have 1,
        ' and 0 holds through Cod 253.
        sSQL = sSQL & sSQLCompl & " (159, 1, 159, '3.3.1.01.24', 'UNIFORMES E EQUIP.PROTECAO', 'UNIFORMES E EQUIP.PROTECAO', null, null, 5, 0, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:57:32',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (160, 1, 160, '3.3.1.01.25', 'VALE TRANSPORTE', 'VALE TRANSPORTE', null, null, 5, 0, '04', 0, null, 1, 'N', 135, '', convert(datetime,'23/05/2014 14:57:48',103), '0', '') "
        ' Cod 161 feeds item 8, and Cod 200 further down feeds item 9.
        sSQL = sSQL & sSQLCompl & " (161, 1, 161, '3.3.2', 'OUTRAS DESPESAS OPERACIONAIS', 'OUTRAS DESPESAS OPERACIONAIS', null, null, 3, 0, '04', 0, null, 0, 'N', 133, '', convert(datetime,'23/05/2014 14:57:55',103), '0', '') "
        ' TipoConta '0' grouping row between 161 and its 37 level-5 children, 163 to 199.
        sSQL = sSQL & sSQLCompl & " (162, 1, 162, '3.3.2.01', 'OUTRAS DEPESAS OPERACIONAIS', '', null, null, 4, 0, '0', 0, null, 0, 'N', 161, '', null, null, '') "
        ' TipoDespesa is 1 on some of these expense rows (water, rent, phones, energy and others)
        ' and 0 on the rest, set row by row.
        sSQL = sSQL & sSQLCompl & " (163, 1, 163, '3.3.2.01.01', 'AGUA E SANEAMENTO', 'AGUA E SANEAMENTO', null, null, 5, 0, '04', 1, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 14:58:10',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (164, 1, 164, '3.3.2.01.02', 'ALUGUEL', 'ALUGUEL', null, null, 5, 0, '04', 1, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 14:58:17',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (165, 1, 165, '3.3.2.01.03', 'AUTENTIC./TABEOLIONATO/PROTES.', 'AUTENTIC./TABEOLIONATO/PROTES.', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 14:58:24',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (166, 1, 166, '3.3.2.01.04', 'BRINDES A CLIENTES', 'BRINDES A CLIENTES', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 14:58:30',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (167, 1, 167, '3.3.2.01.05', 'CONSERVACOES DE INSTALACOES', 'CONSERVACOES DE INSTALACOES', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 14:58:37',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (168, 1, 168, '3.3.2.01.06', 'CONSERVACAO DE MAQ. E EQUIP.', 'CONSERVACAO DE MAQ. E EQUIP.', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 14:58:43',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (169, 1, 169, '3.3.2.01.07', 'CORREIOS', 'CORREIOS', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 14:58:48',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (170, 1, 170, '3.3.2.01.08', 'COZINHA', 'COZINHA', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 14:58:55',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (171, 1, 171, '3.3.2.01.09', 'CUSTAS JUDICIAIS', 'CUSTAS JUDICIAIS', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 14:59:00',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (172, 1, 172, '3.3.2.01.10', 'MATERIAL DE CONSUMO', 'MATERIAL DE CONSUMO', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 14:59:06',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (173, 1, 173, '3.3.2.01.11', 'DEPRECIACAO DE VEICULOS', 'DEPRECIACAO DE VEICULOS', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 14:59:13',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (174, 1, 174, '3.3.2.01.12', 'PUBLICIDADE E PROPAGANDA', 'PUBLICIDADE E PROPAGANDA', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 14:59:21',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (175, 1, 175, '3.3.2.01.13', 'DESPESAS COM TELEFONE', 'DESPESAS COM TELEFONE', null, null, 5, 0, '04', 1, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 14:59:29',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (176, 1, 176, '3.3.2.01.14', 'DESPESAS COM INFORMATICA', 'DESPESAS COM INFORMATICA', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 14:59:37',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (177, 1, 177, '3.3.2.01.15', 'DESPESAS COM INTERNET', 'DESPESAS COM INTERNET', null, null, 5, 0, '04', 1, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 14:59:44',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (178, 1, 178, '3.3.2.01.16', 'DESPESAS COM TELEFONE CELULAR', 'DESPESAS COM TELEFONE CELULAR', null, null, 5, 0, '04', 1, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 14:59:52',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (179, 1, 179, '3.3.2.01.17', 'DESPESAS DE VIAGENS', 'DESPESAS DE VIAGENS', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 14:59:58',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (180, 1, 180, '3.3.2.01.18', 'ENCARGOS COM DEPRECIACAO', 'ENCARGOS COM DEPRECIACAO', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:00:04',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (181, 1, 181, '3.3.2.01.19', 'ENERGIA ELETRICA', 'ENERGIA ELETRICA', null, null, 5, 0, '04', 1, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:00:10',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (182, 1, 182, '3.3.2.01.20', 'EVENTOS, FEIRAS E PROMOCOES', 'EVENTOS, FEIRAS E PROMOCOES', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:00:16',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (183, 1, 183, '3.3.2.01.21', 'FOTOCOPIAS E ENCADERNACOES', 'FOTOCOPIAS E ENCADERNACOES', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:00:22',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (184, 1, 184, '3.3.2.01.22', 'FRETES E CARRETOS', 'FRETES E CARRETOS', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:00:29',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (185, 1, 185, '3.3.2.01.23', 'HONORARIOS', 'HONORARIOS', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:00:36',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (186, 1, 186, '3.3.2.01.24', 'LICENCIAMENTO DE VEICULOS', 'LICENCIAMENTO DE VEICULOS', null, null, 5, 0, '04', 1, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:00:43',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (187, 1, 187, '3.3.2.01.25', 'MANUTENCAO DE VEICULOS', 'MANUTENCAO DE VEICULOS', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:00:50',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (188, 1, 188, '3.3.2.01.26', 'MAQUINAS E EQUIPAMENTOS', 'MAQUINAS E EQUIPAMENTOS', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:01:03',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (189, 1, 189, '3.3.2.01.27', 'MATERIAL DE EXPEDIENTE', 'MATERIAL DE EXPEDIENTE', null, null, 5, 0, '04', 1, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:01:13',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (190, 1, 190, '3.3.2.01.28', 'MATERIAL DE LIMPEZA/CONSERV.', 'MATERIAL DE LIMPEZA/CONSERV.', null, null, 5, 0, '04', 1, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:01:20',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (191, 1, 191, '3.3.2.01.29', 'MENSALIDADES E ASSOC.DE CLASSE', 'MENSALIDADES E ASSOC.DE CLASSE', null, null, 5, 0, '04', 1, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:01:35',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (192, 1, 192, '3.3.2.01.30', 'MOVEIS E UTENCILIOS', 'MOVEIS E UTENCILIOS', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:01:40',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (193, 1, 193, '3.3.2.01.31', 'PNEUS', 'PNEUS', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:01:46',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (194, 1, 194, '3.3.2.01.32', 'PORTES E MALOTES', 'PORTES E MALOTES', null, null, 5, 0, '04', 1, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:01:54',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (195, 1, 195, '3.3.2.01.33', 'REVISTAS E JORNAIS', 'REVISTAS E JORNAIS', null, null, 5, 0, '04', 1, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:02:00',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (196, 1, 196, '3.3.2.01.34', 'SEGUROS DE BENS', 'SEGUROS DE BENS', null, null, 5, 0, '04', 1, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:02:10',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (197, 1, 197, '3.3.2.01.35', 'SEGUROS DE EQUIPAMENTOS', 'SEGUROS DE EQUIPAMENTOS', null, null, 5, 0, '04', 1, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:02:18',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (198, 1, 198, '3.3.2.01.36', 'SEGUROS DE VEICULOS', 'SEGUROS DE VEICULOS', null, null, 5, 0, '04', 1, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:02:22',103), '0', '') "
        ' Last of the run under 162, as segment '37'. Cod 265 continues at '38' without a
        ' CodContaPai.
        sSQL = sSQL & sSQLCompl & " (199, 1, 199, '3.3.2.01.37', 'SERVICOS CONTRATADOS', 'SERVICOS CONTRATADOS', null, null, 5, 0, '04', 0, null, 1, 'N', 162, '', convert(datetime,'23/05/2014 15:02:28',103), '0', '') "
        ' Level-3 DESPESAS TRIBUTARIAS, linked to item 9. Its level-4 row, 201, is a TipoConta '0'
        ' row.
        sSQL = sSQL & sSQLCompl & " (200, 1, 200, '3.3.3', 'DESPESAS TRIBUTARIAS', 'DESPESAS TRIBUTARIAS', null, null, 3, 0, '04', 0, null, 0, 'N', 133, '', convert(datetime,'23/05/2014 15:02:40',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (201, 1, 201, '3.3.3.01', 'DESPESAS TRIBUTARIAS', '', null, null, 4, 0, '0', 0, null, 0, 'N', 200, '', null, null, '') "
        ' Ten level-5 rows, 202 to 211, sit under 201 with segments '01' to '10'.
        sSQL = sSQL & sSQLCompl & " (202, 1, 202, '3.3.3.01.01', 'ALVARA DE LOCALIZACAO', 'ALVARA DE LOCALIZACAO', null, null, 5, 0, '04', 1, null, 1, 'N', 201, '', convert(datetime,'23/05/2014 15:02:53',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (203, 1, 203, '3.3.3.01.02', 'IPVA', 'IPVA', null, null, 5, 0, '04', 1, null, 1, 'N', 201, '', convert(datetime,'23/05/2014 15:03:00',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (204, 1, 204, '3.3.3.01.03', 'CONTRIBUICAO SINDICAL EMPRESA', 'CONTRIBUICAO SINDICAL EMPRESA', null, null, 5, 0, '04', 1, null, 1, 'N', 201, '', convert(datetime,'23/05/2014 15:03:08',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (205, 1, 205, '3.3.3.01.04', 'CORE - CONS REG REPR COMERC.RS', 'CORE - CONS REG REPR COMERC.RS', null, null, 5, 0, '04', 1, null, 1, 'N', 201, '', convert(datetime,'23/05/2014 15:03:15',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (206, 1, 206, '3.3.3.01.05', 'CPMF', 'CPMF', null, null, 5, 0, '04', 0, null, 1, 'N', 201, '', convert(datetime,'23/05/2014 15:03:21',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (207, 1, 207, '3.3.3.01.06', 'INMETRO', 'INMETRO', null, null, 5, 0, '04', 0, null, 1, 'N', 201, '', convert(datetime,'23/05/2014 15:03:27',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (208, 1, 208, '3.3.3.01.07', 'IPTU', 'IPTU', null, null, 5, 0, '04', 1, null, 1, 'N', 201, '', convert(datetime,'23/05/2014 15:03:43',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (209, 1, 209, '3.3.3.01.08', 'MULTAS DEDUTIVEIS', 'MULTAS DEDUTIVEIS', null, null, 5, 0, '04', 0, null, 1, 'N', 201, '', convert(datetime,'23/05/2014 15:03:49',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (210, 1, 210, '3.3.3.01.09', 'MULTAS NAO DEDUTIVEIS', 'MULTAS NAO DEDUTIVEIS', null, null, 5, 0, '04', 0, null, 1, 'N', 201, '', convert(datetime,'23/05/2014 15:03:54',103), '0', '') "
        ' Last row under 201. No row takes a later segment here by Conta.
        sSQL = sSQL & sSQLCompl & " (211, 1, 211, '3.3.3.01.10', 'TAXAS E EMOLUMENTOS', 'TAXAS E EMOLUMENTOS', null, null, 5, 0, '04', 0, null, 1, 'N', 201, '', convert(datetime,'23/05/2014 15:03:59',103), '0', '') "
        ' Cod 212 feeds item 10. It groups both RECEITAS FINANCEIRAS (213) and DESPESAS
        ' FINANCEIRAS (220), and both are added with '+'.
        sSQL = sSQL & sSQLCompl & " (212, 1, 212, '3.4', 'ENCARGOS FINANCEIROS', 'ENCARGOS FINANCEIROS', null, null, 2, 0, '04', 0, null, 0, 'N', 87, '', convert(datetime,'23/05/2014 15:04:06',103), '0', '') "
        ' RECEITAS FINANCEIRAS and its subtree carry TipoDespesa 3, like the revenue rows under
        ' 88. The expense side under 220 carries 0.
        sSQL = sSQL & sSQLCompl & " (213, 1, 213, '3.4.1', 'RECEITAS FINANCEIRAS', 'RECEITAS FINANCEIRAS', null, null, 3, 0, '04', 3, null, 0, 'N', 212, '', convert(datetime,'23/05/2014 15:04:17',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (214, 1, 214, '3.4.1.01', 'RECEITAS FINANCEIRAS', 'RECEITAS FINANCEIRAS', null, null, 4, 0, '04', 3, null, 0, 'N', 213, '', convert(datetime,'23/05/2014 15:04:24',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (215, 1, 215, '3.4.1.01.01', 'DESCONTOS OBTIDOS', 'DESCONTOS OBTIDOS', null, null, 5, 0, '04', 3, null, 1, 'N', 214, '', convert(datetime,'23/05/2014 15:04:32',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (216, 1, 216, '3.4.1.01.02', 'JUROS RECEBIDOS DE CLIENTES', 'JUROS RECEBIDOS DE CLIENTES', null, null, 5, 0, '04', 3, null, 1, 'N', 214, '', convert(datetime,'23/05/2014 15:04:39',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (217, 1, 217, '3.4.1.01.03', 'REEMBOLSO CPMF E IOF S/APLICAC', 'REEMBOLSO CPMF E IOF S/APLICAC', null, null, 5, 0, '04', 3, null, 1, 'N', 214, '', convert(datetime,'23/05/2014 15:04:45',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (218, 1, 218, '3.4.1.01.04', 'RENDIMENTOS S/APLIC.FINANCEIRA', 'RENDIMENTOS S/APLIC.FINANCEIRA', null, null, 5, 0, '04', 3, null, 1, 'N', 214, '', convert(datetime,'23/05/2014 15:04:57',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (219, 1, 219, '3.4.1.01.05', 'VAR.MONETARIA ATIVA S/TRIBUTOS', 'VAR.MONETARIA ATIVA S/TRIBUTOS', null, null, 5, 0, '04', 3, null, 1, 'N', 214, '', convert(datetime,'23/05/2014 15:05:03',103), '0', '') "
        ' Level-3 DESPESAS FINANCEIRAS. Its level-4 row, 221, holds six children, 222 to 227.
        sSQL = sSQL & sSQLCompl & " (220, 1, 220, '3.4.2', 'DESPESAS FINANCEIRAS', 'DESPESAS FINANCEIRAS', null, null, 3, 0, '04', 0, null, 0, 'N', 212, '', convert(datetime,'23/05/2014 15:05:12',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (221, 1, 221, '3.4.2.01', 'DESPESAS FINANCEIRAS', 'DESPESAS FINANCEIRAS', null, null, 4, 0, '04', 0, null, 0, 'N', 220, '', convert(datetime,'23/05/2014 15:05:19',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (222, 1, 222, '3.4.2.01.01', 'DESCONTOS CONCEDIDOS', 'DESCONTOS CONCEDIDOS', null, null, 5, 0, '04', 0, null, 1, 'N', 221, '', convert(datetime,'23/05/2014 15:05:29',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (223, 1, 223, '3.4.2.01.02', 'IOF', 'IOF', null, null, 5, 0, '04', 0, null, 1, 'N', 221, '', convert(datetime,'23/05/2014 15:05:35',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (224, 1, 224, '3.4.2.01.03', 'JUROS DE MORA SOBRE TRIBUTOS', 'JUROS DE MORA SOBRE TRIBUTOS', null, null, 5, 0, '04', 0, null, 1, 'N', 221, '', convert(datetime,'23/05/2014 15:05:42',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (225, 1, 225, '3.4.2.01.04', 'JUROS E C.M. S/EMPR.E FINANC.', 'JUROS E C.M. S/EMPR.E FINANC.', null, null, 5, 0, '04', 0, null, 1, 'N', 221, '', convert(datetime,'23/05/2014 15:05:48',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (226, 1, 226, '3.4.2.01.05', 'JUROS PAGOS A FORNECEDORES', 'JUROS PAGOS A FORNECEDORES', null, null, 5, 0, '04', 0, null, 1, 'N', 221, '', convert(datetime,'23/05/2014 15:05:54',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (227, 1, 227, '3.4.2.01.06', 'TARIFAS BANCARIAS', 'TARIFAS BANCARIAS', null, null, 5, 0, '04', 0, null, 1, 'N', 221, '', convert(datetime,'23/05/2014 15:05:59',103), '0', '') "
        ' Cod 228 feeds item 11, and Cod 233 feeds item 12.
        sSQL = sSQL & sSQLCompl & " (228, 1, 228, '3.5', 'DESPESAS NAO OPERACIONAIS', 'DESPESAS NAO OPERACIONAIS', null, null, 2, 0, '04', 0, null, 0, 'N', 87, '', convert(datetime,'23/05/2014 15:06:05',103), '0', '') "
        ' Chain 228 > 229 > 230 repeats one description over three levels; only GrauConta and
        ' Conta differ.
        sSQL = sSQL & sSQLCompl & " (229, 1, 229, '3.5.1', 'DESPESAS NAO OPERACIONAIS', 'DESPESAS NAO OPERACIONAIS', null, null, 3, 0, '04', 0, null, 0, 'N', 228, '', convert(datetime,'23/05/2014 15:06:10',103), '0', '') "
        ' Level-4 parent of the two loss rows 231 and 232.
        sSQL = sSQL & sSQLCompl & " (230, 1, 230, '3.5.1.01', 'DESPESAS NAO OPERACIONAIS', 'DESPESAS NAO OPERACIONAIS', null, null, 4, 0, '04', 0, null, 0, 'N', 229, '', convert(datetime,'23/05/2014 15:06:15',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (231, 1, 231, '3.5.1.01.01', 'PERDAS NA VENDA ATIVO PERMANEN', 'PERDAS NA VENDA ATIVO PERMANEN', null, null, 5, 0, '04', 0, null, 1, 'N', 230, '', convert(datetime,'23/05/2014 15:06:23',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (232, 1, 232, '3.5.1.01.02', 'PERDAS/DANOS/ROUBOS', 'PERDAS/DANOS/ROUBOS', null, null, 5, 0, '04', 0, null, 1, 'N', 230, '', convert(datetime,'23/05/2014 15:06:29',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (233, 1, 233, '3.6', 'RECEITAS NAO OPERACIONAIS', 'RECEITAS NAO OPERACIONAIS', null, null, 2, 0, '04', 0, null, 0, 'N', 87, '', convert(datetime,'23/05/2014 15:06:34',103), '0', '') "
        ' Chain 233 > 234 > 235 leads to three level-5 rows, 236 to 238.
        sSQL = sSQL & sSQLCompl & " (234, 1, 234, '3.6.1', 'RECEITAS NAO OPERACIONAIS', 'RECEITAS NAO OPERACIONAIS', null, null, 3, 0, '04', 3, null, 0, 'N', 233, '', convert(datetime,'23/05/2014 15:06:42',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (235, 1, 235, '3.6.1.01', 'RECEITAS NAO OPERACIONAIS', 'RECEITAS NAO OPERACIONAIS', null, null, 4, 0, '04', 3, null, 0, 'N', 234, '', convert(datetime,'23/05/2014 15:06:48',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (236, 1, 236, '3.6.1.01.01', 'DIVIDENDOS RECEBIDOS', 'DIVIDENDOS RECEBIDOS', null, null, 5, 0, '04', 3, null, 1, 'N', 235, '', convert(datetime,'23/05/2014 15:06:54',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (237, 1, 237, '3.6.1.01.02', 'GANHO VENDA ATIVO PERMANENTE', 'GANHO VENDA ATIVO PERMANENTE', null, null, 5, 0, '04', 3, null, 1, 'N', 235, '', convert(datetime,'23/05/2014 15:07:02',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (238, 1, 238, '3.6.1.01.03', 'INDENIZACOES RECEBIDAS', 'INDENIZACOES RECEBIDAS', null, null, 5, 0, '04', 3, null, 1, 'N', 235, '', convert(datetime,'23/05/2014 15:07:07',103), '0', '') "
        ' Level-2 IMPOSTOS INCIDENTES S/RENDA. No link row names 239 or anything under it.
        sSQL = sSQL & sSQLCompl & " (239, 1, 239, '3.7', 'IMPOSTOS INCIDENTES S/RENDA', 'IMPOSTOS INCIDENTES S/RENDA', null, null, 2, 0, '04', 3, null, 0, 'N', 87, '', convert(datetime,'23/05/2014 15:07:25',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (240, 1, 240, '3.7.1', 'IMPOSTOS INCIDENTES S/RENDA', 'IMPOSTOS INCIDENTES S/RENDA', null, null, 3, 0, '04', 3, null, 0, 'N', 239, '', convert(datetime,'23/05/2014 15:07:31',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (241, 1, 241, '3.7.1.01', 'IMPOSTOS INCIDENTES S/RENDA', 'IMPOSTOS INCIDENTES S/RENDA', null, null, 4, 0, '04', 3, null, 0, 'N', 240, '', convert(datetime,'23/05/2014 15:07:37',103), '0', '') "
        ' The two income-tax rows, 242 and 243, have BloquearLancamentosFinanceiro '1'.
        sSQL = sSQL & sSQLCompl & " (242, 1, 242, '3.7.1.01.01', 'CONTRIBUICAO SOCIAL', 'CONTRIBUICAO SOCIAL', null, null, 5, 0, '04', 3, null, 1, 'N', 241, '', convert(datetime,'23/05/2014 15:07:51',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (243, 1, 243, '3.7.1.01.02', 'IMPOSTO DE RENDA', 'IMPOSTO DE RENDA', null, null, 5, 0, '04', 3, null, 1, 'N', 241, '', convert(datetime,'23/05/2014 15:08:04',103), '1', '') "
        ' RESULT. LIQUIDO TRANSFERIDO repeats over levels 2 to 4 (244 to 246) and has two level-5
        ' rows, 247 and 248. No link names any of them.
        sSQL = sSQL & sSQLCompl & " (244, 1, 244, '3.8', 'RESULT. LIQUIDO TRANSFERIDO', 'RESULT. LIQUIDO TRANSFERIDO', null, null, 2, 0, '04', 3, null, 0, 'N', 87, '', convert(datetime,'23/05/2014 15:08:17',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (245, 1, 245, '3.8.1', 'RESULT. LIQUIDO TRANSFERIDO', 'RESULT. LIQUIDO TRANSFERIDO', null, null, 3, 0, '04', 3, null, 0, 'N', 244, '', convert(datetime,'23/05/2014 15:08:22',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (246, 1, 246, '3.8.1.01', 'RESULT. LIQUIDO TRANSFERIDO', 'RESULT. LIQUIDO TRANSFERIDO', null, null, 4, 0, '04', 3, null, 0, 'N', 245, '', convert(datetime,'23/05/2014 15:08:29',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (247, 1, 247, '3.8.1.01.01', 'APURACAO DO RESULTADO DO EXERC', 'APURACAO DO RESULTADO DO EXERC', null, null, 5, 0, '04', 2, null, 1, 'N', 246, '', convert(datetime,'23/05/2014 15:08:43',103), '0', '') "
        ' Of the two rows under 246, only 248 has BloquearLancamentosFinanceiro '1'. Both have
        ' TipoDespesa 2, where their parents have 3.
        sSQL = sSQL & sSQLCompl & " (248, 1, 248, '3.8.1.01.02', 'RESULTADO LIQUIDO TRANSFERIDO', 'RESULTADO LIQUIDO TRANSFERIDO', null, null, 5, 0, '04', 2, null, 1, 'N', 246, '', convert(datetime,'23/05/2014 15:08:52',103), '1', '') "
        ' From Cod 249 to 269, CodContaPai is null. Their position shows only in Conta:
        ' '3.2.1.01.14' falls under Cod 112 by number. Anything that walks the tree by CodContaPai
        ' will not reach these rows from their parents.
        sSQL = sSQL & sSQLCompl & " (249, 1, 249, '3.2.1.01.14', 'SUBT.MERCADORIAS', 'SUBT.MERCADORIAS', null, null, 5, 0, '04', 2, null, 1, 'N', null, '', convert(datetime,'23/05/2014 15:09:01',103), '1', '') "
        ' Falls under Cod 8 by Conta. It has subgrupo 'N', while its group row has 'C'.
        sSQL = sSQL & sSQLCompl & " (250, 1, 250, '1.1.1.04.01', 'CLIENTES DIVERSOS', 'CLIENTES DIVERSOS', null, null, 5, 0, '01', 3, null, 1, 'N', null, '', convert(datetime,'23/05/2014 15:09:27',103), '0', '') "
        ' Cod 251 is the credit account for the net value on purchase invoices.
        sSQL = sSQL & sSQLCompl & " (251, 1, 251, '2.1.1.01.01', 'FORNECEDORES DE MERCADORIAS', 'FORNECEDORES DE MERCADORIAS', null, null, 5, 0, '02', 0, null, 1, 'N', null, '', convert(datetime,'23/05/2014 15:09:53',103), '0', '') "
        ' Falls under Cod 6 by Conta. Its subgrupo 'B' matches Cod 5 CAIXA.
        sSQL = sSQL & sSQLCompl & " (252, 1, 252, '1.1.1.02.01', 'BANCOS', 'BANCOS', null, null, 5, 0, '01', 2, null, 1, 'B', null, '', convert(datetime,'23/05/2014 15:09:59',103), '1', '') "
        ' Falls under 112 by Conta, as segment '15' after 249.
        sSQL = sSQL & sSQLCompl & " (253, 1, 253, '3.2.1.01.15', 'BONIFICACOES DE FORNECEDORES', 'BONIFICACOES DE FORNECEDORES', null, null, 5, 0, '04', 2, null, 1, 'N', null, '', convert(datetime,'23/05/2014 15:10:11',103), '1', '') "
        ' '3.9' is a level-2 row with a null parent, so not even the root 87 reaches it by
        ' CodContaPai. 255 to 257 continue the chain by Conta.
        sSQL = sSQL & sSQLCompl & " (254, 1, 254, '3.9', 'OUTRAS RECEITAS', 'OUTRAS RECEITAS', null, null, 2, 1, '04', 3, null, 0, 'N', null, '', convert(datetime,'23/05/2014 15:10:21',103), '0', '') "
        ' Cod 255 is the group that feeds item 13 (OUTRAS RECEITAS) of the income statement.
        sSQL = sSQL & sSQLCompl & " (255, 1, 255, '3.9.1', 'OUTRAS RECEITAS', 'OUTRAS RECEITAS', null, null, 3, 1, '04', 3, null, 0, 'N', null, '', convert(datetime,'23/05/2014 15:10:28',103), '0', '') "
        ' Level-4 row between 255 and 257. All three are tied only by Conta.
        sSQL = sSQL & sSQLCompl & " (256, 1, 256, '3.9.1.01', 'OUTRAS RECEITAS', 'OUTRAS RECEITAS', null, null, 4, 1, '04', 3, null, 0, 'N', null, '', convert(datetime,'23/05/2014 15:10:36',103), '0', '') "
        ' BONIFICACOES ends the '3.9' chain. BONIFICACOES DE FORNECEDORES (253) and BONIFICACAO A
        ' CLIENTES (114) are separate rows under 112.
        sSQL = sSQL & sSQLCompl & " (257, 1, 257, '3.9.1.01.01', 'BONIFICACOES', 'BONIFICACOES', null, null, 5, 1, '04', 3, null, 1, 'N', null, '', convert(datetime,'23/05/2014 15:10:49',103), '0', '') "
        ' '2.1.5' EMPRESTIMOS is a level-3 group under 39 by Conta, and 259 and 260 extend it.
        sSQL = sSQL & sSQLCompl & " (258, 1, 258, '2.1.5', 'EMPRESTIMOS', 'EMPRESTIMOS', null, null, 3, 1, '02', 2, null, 0, 'N', null, '', convert(datetime,'23/05/2014 15:11:07',103), '1', '') "
        ' A TipoConta '0' row in the middle of the chain. Its PlanoConta is 0, while its
        ' neighbours 258 and 260 have 1.
        sSQL = sSQL & sSQLCompl & " (259, 1, 259, '2.1.5.01', 'EMPRESTIMOS', '', null, null, 4, 0, '0', 0, null, 0, 'N', null, '', null, null, '') "
        sSQL = sSQL & sSQLCompl & " (260, 1, 260, '2.1.5.01.01', 'EMPRESTIMO BANCOS', 'EMPRESTIMO BANCOS', null, null, 5, 1, '02', 2, null, 1, 'B', null, '', convert(datetime,'23/05/2014 15:11:25',103), '1', '') "
        ' Cods 261 and 262 sit under 73 by Conta.
        sSQL = sSQL & sSQLCompl & " (261, 1, 261, '2.1.4.02.01', 'ADIANTAMENTO DE CLIENTES', 'ADIANTAMENTO DE CLIENTES', null, null, 5, 1, '02', 2, null, 1, 'C', null, '', convert(datetime,'23/05/2014 15:11:32',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (262, 1, 262, '2.1.4.02.02', 'OUTROS ADIANTAMENTOS', 'OUTROS ADIANTAMENTOS', null, null, 5, 1, '02', 2, null, 1, 'B', null, '', convert(datetime,'23/05/2014 15:11:38',103), '1', '') "
        ' Falls under 61 by Conta as segment '05', after 62 to 65.
        sSQL = sSQL & sSQLCompl & " (263, 1, 263, '2.1.2.03.05', 'CORREIOS E ENVIOS A PAGAR', 'CORREIOS E ENVIOS A PAGAR', null, null, 5, 1, '02', 2, null, 1, 'B', null, '', convert(datetime,'23/05/2014 15:11:55',103), '1', '') "
        ' COMISSOES SOBRE VENDA takes segment '26' under 135, by Conta only.
        sSQL = sSQL & sSQLCompl & " (264, 1, 264, '3.3.1.01.26', 'COMISSOES SOBRE VENDA', 'COMISSOES SOBRE VENDA', null, null, 5, 1, '04', 0, null, 1, 'N', null, '', convert(datetime,'23/05/2014 15:12:09',103), '0', '') "
        sSQL = sSQL & sSQLCompl & " (265, 1, 265, '3.3.2.01.38', 'COMBUSTIVEIS E LUBRIFICANTES', 'COMBUSTIVEIS E LUBRIFICANTES', null, null, 5, 1, '04', 0, null, 1, 'N', null, '', convert(datetime,'23/05/2014 15:12:17',103), '0', '') "
        ' Falls under 13 by Conta as '06'. Unlike 14 to 18, it has subgrupo 'B' rather than 'C'.
        sSQL = sSQL & sSQLCompl & " (266, 1, 266, '1.1.1.07.06', 'CONTR. SOCIAL ESTIMADA', 'CONTR. SOCIAL ESTIMADA', null, null, 5, 1, '01', 2, null, 1, 'B', null, '', convert(datetime,'23/05/2014 15:12:26',103), '1', '') "
        sSQL = sSQL & sSQLCompl & " (267, 1, 267, '2.1.1.02.01', 'OUTROS FORNECEDORES', 'OUTROS FORNECEDORES', null, null, 5, 1, '02', 2, null, 1, 'B', null, '', convert(datetime,'23/05/2014 15:12:34',103), '1', '') "
        ' Falls under 33 by Conta as '04'.
        sSQL = sSQL & sSQLCompl & " (268, 1, 268, '1.3.2.02.04', 'MAQUINAS E EQUIPAMENTOS', 'MAQUINAS E EQUIPAMENTOS', null, null, 5, 1, '01', 2, null, 1, 'B', null, '', convert(datetime,'23/05/2014 15:12:52',103), '1', '') "
        ' VENDAS '3.1.1.01.03' is the third level-5 row under 90 by Conta, next to 91 and 92.
        sSQL = sSQL & sSQLCompl & " (269, 1, 269, '3.1.1.01.03', 'VENDAS', 'VENDAS', null, null, 5, 1, '04', 3, null, 1, 'N', null, '', convert(datetime,'23/05/2014 15:13:03',103), '0', '') "
        ' Unlike Cods 249 to 269, this row sets its parent (19, ADIANTAMENTO A FORNECEDORES) in
        ' CodContaPai.
        sSQL = sSQL & sSQLCompl & " (270, 1, 270, '1.1.1.08.01', 'ADIANTAMENTO A FORNECEDORES', 'ADIANTAMENTO A FORNECEDORES', null, null, 5, 0, '01', 2, null, 1, 'C', 19, '', convert(datetime,'26/04/2021 14:41:38',103), '0', '') "

        ' Only the text is returned. The caller runs it, and any failure surfaces there, not here.
        Return sSQL
    End Function

End Class
End Namespace
