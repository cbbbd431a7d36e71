/*
 * Builds the SQL expression for a product's available stock from a configurable formula.
 * FormulaQuery parses a '|'-separated formula (the argument, or the Formula property when the
 * argument is blank) into one sign per term. It stores those signs in _mvFormulaEstoqueDisponivel,
 * and for the numbered stock types L1 to L15 also in _tipoEstoque and _operadoresTipoEstoque.
 * QuerySQL calls that parse first, then joins each configured term's scalar subquery, prefixed by
 * its sign, into one parenthesised arithmetic expression. Each other Query method returns one
 * ISNULL-wrapped correlated subquery, matching a single product through aliasProduto or a whole
 * group through a NIVEL prefix, limited to the companies in codEmpresas.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{    
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;    
    using System.Linq;
    using System.Text;
    using Evvavex.Util;

    public partial class EstoqueDisponivel
    {
        #region FormulaEstoqueDisponivel        

        /// <summary>
        /// Rebuilds the parsed formula state from scratch on every call, so QuerySQL always works
        /// from the current formula and configuration rather than from a previous parse.
        /// </summary>
        private void FormulaQuery(string formulaEstoqueDisponivel = "")
        {
            // Clearing the operator holder and both stock-type collections first stops terms from
            // an earlier call from being added again; the numbered types are added once per
            // matching formula entry.
            _mvFormulaEstoqueDisponivel = new MV_FormulaEstoqueDisponivel();
            _tipoEstoque.Clear();
            _operadoresTipoEstoque.Clear();

            // The purchase-order flag starts from the general configuration, while the sales-order
            // and pre-sale flags start false; any of the three can be turned on later by the
            // forced-inclusion block.
            _naoConsiderarPedidosComprasNoDisponivel = db.ConfGeral.NaoConsiderarPedidosComprasDisponivel.Bool();
            _naoConsiderarPedidosVendasNoDisponivel = false;
            _naoConsiderarPrevendasNoDisponivel = false;

            // Example: "+L1|-PV|+PC|" splits into "+L1", "-PV", "+PC" and a trailing empty entry.
            var formulas = !string.IsNullOrWhiteSpace(formulaEstoqueDisponivel) ? formulaEstoqueDisponivel.Split('|') : this.Formula.Split('|');
            foreach (var formula in formulas)
            {
                // Empty entries, such as the one after a trailing '|' or between two adjacent '|',
                // are skipped before Substring runs on them.
                if (string.IsNullOrEmpty(formula))
                {
                    continue;
                }
                // The first character of each entry is taken as its sign and the rest,
                // upper-cased, as the term code: "-pv" gives operator "-" and code "PV". A
                // one-character entry leaves an empty code, which falls to the default case.
                var operador = formula.Substring(0, 1);
                var estoqueCampo = formula.Substring(1).ToUpper();
                // Each L1 to L15 code records its number in _tipoEstoque and its sign both on the
                // holder and in _operadoresTipoEstoque. The remaining codes set only a sign on the
                // holder, and unknown codes are ignored.
                switch (estoqueCampo)
                {
                    case "L1":
                        _tipoEstoque.Add(1);
                        _mvFormulaEstoqueDisponivel.Estoque1Operador = operador;
                        _operadoresTipoEstoque.Add(1, operador);
                        break;
                    case "L2":
                        _tipoEstoque.Add(2);
                        _mvFormulaEstoqueDisponivel.Estoque2Operador = operador;
                        _operadoresTipoEstoque.Add(2, operador);
                        break;
                    case "L3":
                        _tipoEstoque.Add(3);
                        _mvFormulaEstoqueDisponivel.Estoque3Operador = operador;
                        _operadoresTipoEstoque.Add(3, operador);
                        break;
                    case "L4":
                        _tipoEstoque.Add(4);
                        _mvFormulaEstoqueDisponivel.Estoque4Operador = operador;
                        _operadoresTipoEstoque.Add(4, operador);
                        break;
                    case "L5":
                        _tipoEstoque.Add(5);
                        _mvFormulaEstoqueDisponivel.Estoque5Operador = operador;
                        _operadoresTipoEstoque.Add(5, operador);
                        break;
                    case "L6":
                        _tipoEstoque.Add(6);
                        _mvFormulaEstoqueDisponivel.Estoque6Operador = operador;
                        _operadoresTipoEstoque.Add(6, operador);
                        break;
                    case "L7":
                        _tipoEstoque.Add(7);
                        _mvFormulaEstoqueDisponivel.Estoque7Operador = operador;
                        _operadoresTipoEstoque.Add(7, operador);
                        break;
                    case "L8":
                        _tipoEstoque.Add(8);
                        _mvFormulaEstoqueDisponivel.Estoque8Operador = operador;
                        _operadoresTipoEstoque.Add(8, operador);
                        break;
                    case "L9":
                        _tipoEstoque.Add(9);
                        _mvFormulaEstoqueDisponivel.Estoque9Operador = operador;
                        _operadoresTipoEstoque.Add(9, operador);
                        break;
                    case "L10":
                        _tipoEstoque.Add(10);
                        _mvFormulaEstoqueDisponivel.Estoque10Operador = operador;
                        _operadoresTipoEstoque.Add(10, operador);
                        break;
                    case "L11":
                        _tipoEstoque.Add(11);
                        _mvFormulaEstoqueDisponivel.Estoque11Operador = operador;
                        _operadoresTipoEstoque.Add(11, operador);
                        break;
                    case "L12":
                        _tipoEstoque.Add(12);
                        _mvFormulaEstoqueDisponivel.Estoque12Operador = operador;
                        _operadoresTipoEstoque.Add(12, operador);
                        break;
                    case "L13":
                        _tipoEstoque.Add(13);
                        _mvFormulaEstoqueDisponivel.Estoque13Operador = operador;
                        _operadoresTipoEstoque.Add(13, operador);
                        break;
                    case "L14":
                        _tipoEstoque.Add(14);
                        _mvFormulaEstoqueDisponivel.Estoque14Operador = operador;
                        _operadoresTipoEstoque.Add(14, operador);
                        break;
                    case "L15":
                        _tipoEstoque.Add(15);
                        _mvFormulaEstoqueDisponivel.Estoque15Operador = operador;
                        _operadoresTipoEstoque.Add(15, operador);
                        break;
                    case "OS":
                        _mvFormulaEstoqueDisponivel.OrdensServicosOperador = operador;
                        break;
                    case "PRV":
                        _mvFormulaEstoqueDisponivel.PreVendaOperador = operador;
                        break;
                    case "PV":
                        _mvFormulaEstoqueDisponivel.PedidosVendaOperador = operador;
                        break;
                    case "PC":
                        _mvFormulaEstoqueDisponivel.PedidosCompraOperador = operador;
                        break;
                    case "VF":
                        _mvFormulaEstoqueDisponivel.VendaEntregaFuturaOperador = operador;
                        break;
                    case "CF":
                        _mvFormulaEstoqueDisponivel.CompraEntregaFuturaOperador = operador;
                        break;
                    case "PRD":
                        _mvFormulaEstoqueDisponivel.ProducaoOperador = operador;
                        break;
                    // PRDS also sets the components sign to "-", whatever sign the entry carried.
                    case "PRDS":
                        _mvFormulaEstoqueDisponivel.ProducoesOperador = operador;
                        _mvFormulaEstoqueDisponivel.ProducoesComponentesOperador = "-";
                        break;
                    case "PRDSET":
                        _mvFormulaEstoqueDisponivel.ProducoesSementesEtapasOperador = operador;
                        break;
                    default:
                        break;
                }
            }

            // When forced inclusion is on, any of purchase orders, sales orders or pre-sales
            // missing from the formula gets a default sign ("+" for purchases, "-" for the other
            // two), and its flag records that the term was added here rather than configured.
            if (_forcarIncluirPrevendasPedidos)
            {
                if (string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.PedidosCompraOperador))
                {
                    _mvFormulaEstoqueDisponivel.PedidosCompraOperador = "+";
                    _naoConsiderarPedidosComprasNoDisponivel = true;
                }
                if (string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.PedidosVendaOperador))
                {
                    _mvFormulaEstoqueDisponivel.PedidosVendaOperador = "-";
                    _naoConsiderarPedidosVendasNoDisponivel = true;
                }
                if (string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.PreVendaOperador))
                {
                    _mvFormulaEstoqueDisponivel.PreVendaOperador = "-";
                    _naoConsiderarPrevendasNoDisponivel = true;
                }
            }
        }
        #endregion

        /// <summary>
        /// Returns a string of the form "(0 &lt;sign&gt;&lt;term&gt;&lt;sign&gt;&lt;term&gt;... ) "
        /// to be placed inside an outer query. aliasProduto and aliasProdutoLote are SQL
        /// expressions from that outer query, and aliasGrupo, when given, switches the terms to
        /// group-level matching. The default aliasProduto expects the outer query to expose
        /// prod.Cod.
        /// </summary>
        public string QuerySQL(
            string codEmpresas, 
            string aliasProduto = "prod.Cod", 
            string aliasProdutoLote = "", 
            string aliasGrupo = "", 
            bool removeParentesesCodEmpresasEstoqueAtual = true, 
            bool desconsiderarEmpresasConfiguradorGeral = false, 
            string linhaGrade = "", 
            string colunaGrade = ""
        )
        {
            // The parse has to run first, because every append below reads the fields FormulaQuery
            // fills.
            FormulaQuery();
            // A company list in the general configuration replaces the caller's codEmpresas unless
            // desconsiderarEmpresasConfiguradorGeral is true.
            if (!string.IsNullOrEmpty(db.ConfGeral.EmpresasEstoqueDisponivel) && !desconsiderarEmpresasConfiguradorGeral)
                codEmpresas = db.ConfGeral.EmpresasEstoqueDisponivel;

            var subQuery = new StringBuilder();
            // The leading 0 lets every term carry its own sign. Example: formula "+L1|-PV" yields
            // "(0 +<stock L1 subquery> - ISNULL((SELECT ...),0)) ", and an empty formula yields
            // "(0 ) ", which evaluates to zero.
            subQuery.Append("(0 ");
            var operador = string.Empty;

            // Stock types are appended in the order they were first added from the formula, each
            // with a fresh Estoque built on the same db.
            foreach (var tipoEstoques in _tipoEstoque)
            {
                if (tipoEstoques == 0)
                {
                    continue;   // nao tem estoque 0 no estoque atual, mas pode ter no configurador do estoque disponivel
                }

                // Looks up the sign stored for this stock type. FormulaQuery always adds a type to
                // both collections together, so a sign is present.
                operador = _operadoresTipoEstoque.FirstOrDefault(x => x.Key == tipoEstoques).Value;
                subQuery.Append(operador + new Estoque(db).EstoqueAtualSQL(codEmpresas, tipoEstoques.ToString(), aliasProduto, aliasProdutoLote, aliasGrupo, removeParentesesCodEmpresasEstoqueAtual, "", linhaGrade, colunaGrade, false, false));
            }

            // The remaining terms are appended in this fixed order, whatever their order in the
            // formula. Only the terms that received a sign are included.
            if (!string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.OrdensServicosOperador))
                subQuery.Append(_mvFormulaEstoqueDisponivel.OrdensServicosOperador + QueryOrdensServicosSQL(codEmpresas, aliasProduto, aliasGrupo, linhaGrade, colunaGrade));

            if (!string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.PreVendaOperador))
                subQuery.Append(_mvFormulaEstoqueDisponivel.PreVendaOperador + QueryPreVendasSQL(codEmpresas, aliasProduto, aliasGrupo, linhaGrade, colunaGrade));

            if (!string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.PedidosVendaOperador))
                subQuery.Append(_mvFormulaEstoqueDisponivel.PedidosVendaOperador + QueryPedidosVendaSQL(codEmpresas, aliasProduto, aliasProdutoLote, aliasGrupo, linhaGrade, colunaGrade));

            // The purchase-order term is also left out when its flag is set, either by the
            // configuration or because forced inclusion supplied it. Sales orders and pre-sales
            // have no such check here.
            if (!string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.PedidosCompraOperador) && !_naoConsiderarPedidosComprasNoDisponivel)
                subQuery.Append(_mvFormulaEstoqueDisponivel.PedidosCompraOperador + QueryQuantidadePedidosCompraSQL(codEmpresas, aliasProduto, aliasGrupo));

            if (!string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.VendaEntregaFuturaOperador))
                subQuery.Append(_mvFormulaEstoqueDisponivel.VendaEntregaFuturaOperador + QueryVendaEntregaFuturaSQL(codEmpresas, aliasProduto, aliasGrupo));

            if (!string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.CompraEntregaFuturaOperador))
                subQuery.Append(_mvFormulaEstoqueDisponivel.CompraEntregaFuturaOperador + QueryQuantidadeCompraEntregaFuturaSQL(codEmpresas, aliasProduto, aliasGrupo));

            if (!string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.ProducaoOperador))
                subQuery.Append(_mvFormulaEstoqueDisponivel.ProducaoOperador + QueryProducaoSQL(codEmpresas, aliasProduto, aliasGrupo));

            if (!string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.ProducoesOperador))
                subQuery.Append(_mvFormulaEstoqueDisponivel.ProducoesOperador + QueryProducoesSQL(codEmpresas, aliasProduto, aliasGrupo));

            if (!string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.ProducoesSementesEtapasOperador))
                subQuery.Append(_mvFormulaEstoqueDisponivel.ProducoesSementesEtapasOperador + QueryProducoesSementesEtapasSQL(codEmpresas, aliasProduto, aliasProdutoLote, aliasGrupo));

            // Closes the parenthesis opened with "(0 " and ends the line.
            subQuery.AppendLine(") ");

            return subQuery.ToString();
        }

        /// <summary>
        /// Sums the quantities of service-order products as a correlated subquery, wrapped so that
        /// no matching rows yields 0. Products whose group family is '09' are excluded.
        /// </summary>
        public string QueryOrdensServicosSQL(string codEmpresas, string aliasProduto = "prod.Cod", string aliasGrupo = "", string linhaGrade = "", string colunaGrade = "")
        {
            var query = new StringBuilder();

            query.Append(" (ISNULL((SELECT ISNULL(SUM(ITN1.QUANTIDADE), 0) AS AFATURAR ");
            query.AppendLine(" FROM DBO.TAB_ORDENSSERVICOSNEWPRODUTOS AS ITN1 ");
            query.AppendLine(" INNER JOIN DBO.TAB_ORDENSSERVICOSNEW AS OSN1 ON ITN1.CODORDENSSERVICOSNEW = OSN1.COD ");
            query.AppendLine(" INNER JOIN DBO.TAB_PRODUTOS AS PROD1 ON PROD1.COD = ITN1.CODPRODUTOS ");
            query.AppendLine(" INNER JOIN DBO.TAB_PRODUTOSGRUPOS GRUP1 ON GRUP1.COD = PROD1.CODPRODUTOSGRUPOS ");
            // The lot join is added only when a grid line or column is requested, because only the
            // grid filter below refers to OSITL1.
            if (!string.IsNullOrWhiteSpace(linhaGrade) || !string.IsNullOrWhiteSpace(colunaGrade))
            {
                query.AppendLine(" INNER JOIN TAB_OrdensServicosNewProdutosLote AS OSITL1 ON ITN1.COD = OSITL1.CODORDENSSERVICOSNEWPRODUTOS ");
            }
            query.AppendLine(" WHERE isnull(GRUP1.FAMILIA,'') <> '09' ");
            // Without aliasGrupo the row must match the outer product expression. With it,
            // GRUP1.NIVEL must start with the value of the aliasGrupo expression, so a group code
            // also matches all its subgroups.
            if (string.IsNullOrWhiteSpace(aliasGrupo))
                query.AppendLine(" AND (ITN1.CODPRODUTOS = " + aliasProduto + ") ");
            else
                query.AppendLine(" AND GRUP1.NIVEL LIKE " + aliasGrupo + " + '%' ");
            query.AppendLine(" AND (NOT OSN1.SITUACAO = 'C')  "); // as canceladas nao descontam no estoque atual
            // Only orders whose status is flagged to update available stock count, and only for
            // the listed companies; codEmpresas is inserted raw into IN (...), so it must be a
            // comma-separated list.
            query.AppendLine(" AND (OSN1.CODORDENSSERVICOSNEWSTATUS IN (SELECT COD FROM DBO.TAB_ORDENSSERVICOSNEWSTATUS WHERE ATUALIZAESTOQUEDISPONIVEL = 1)) ");
            query.AppendLine(" AND (OSN1.CODEMPRESAS in (" + codEmpresas + "))");

            // Limitar query
            if (CodOrdensServicosNewDesconsiderar != null && CodOrdensServicosNewDesconsiderar.Count > 0)
                query.AppendLine(" And (OSN1.Cod not in ( " + string.Join(",", CodOrdensServicosNewDesconsiderar.ToArray()) + "))");

            // The grid filter keeps only lots whose grid type matches the requested column and/or
            // line. The "1 = 1" lets each optional condition start with "and".
            if (!string.IsNullOrEmpty(colunaGrade) || !string.IsNullOrEmpty(linhaGrade))
            {
                query.AppendLine(" AND OSITL1.Lote in (select t.Cod from TAB_ProdutosGrade g inner join TAB_ProdutosGradeTipo t on t.CodProdutosGrade= g.Cod where 1 = 1 ");

                if (!string.IsNullOrEmpty(colunaGrade))
                {
                    // Single quotes are doubled so the value stays inside the SQL string literal.
                    query.AppendLine(" and t.Coluna = '" + colunaGrade.Replace("'", "''") + "'");
                }
                if (!string.IsNullOrEmpty(linhaGrade))
                {
                    query.AppendLine(" and t.Linha = '" + linhaGrade.Replace("'", "''") + "'");
                }

                query.AppendLine(" )");
            }

            query.AppendLine(" ), 0) ");
            query.AppendLine(") ");

            return query.ToString();
        }
        /// <summary>
        /// Sums quantities on pre-sale items as a correlated subquery, returning 0 when no row
        /// matches. Unlike the service-order version, it joins the product and group tables only
        /// for group matching, placing those joins before the WHERE.
        /// </summary>
        public string QueryPreVendasSQL(string codEmpresas, string aliasProduto = "prod.Cod", string aliasGrupo = "", string linhaGrade = "", string colunaGrade = "")
        {
            var query = new StringBuilder();

            query.Append(" ISNULL((SELECT ISNULL(SUM(IT1.QUANTIDADE),0) AS AFATURAR ");
            query.AppendLine(" FROM TAB_PREVENDAITENS IT1 ");
            query.AppendLine(" INNER JOIN TAB_PREVENDA PV1 ON IT1.CODPREVENDA = PV1.COD ");

            // The lot join is needed only for the grid filter below, which refers to PVITL1.
            if (!string.IsNullOrWhiteSpace(linhaGrade) || !string.IsNullOrWhiteSpace(colunaGrade))
            {
                query.AppendLine(" INNER JOIN TAB_PreVendaItensLote AS PVITL1 ON IT1.COD = PVITL1.CODPREVENDAITENS ");
            }

            if (string.IsNullOrWhiteSpace(aliasGrupo))
                query.AppendLine(" WHERE IT1.CODPRODUTOS = " + aliasProduto);
            else
            {
                query.AppendLine(" INNER JOIN TAB_PRODUTOS AS PROD1 ON PROD1.COD = IT1.CODPRODUTOS ");
                query.AppendLine(" INNER JOIN TAB_PRODUTOSGRUPOS GRUP1 ON GRUP1.COD = PROD1.CODPRODUTOSGRUPOS ");
                query.AppendLine(" WHERE GRUP1.NIVEL LIKE " + aliasGrupo + " + '%' ");
            }

            if (!string.IsNullOrEmpty(colunaGrade) || !string.IsNullOrEmpty(linhaGrade))
            {                
                query.AppendLine(" AND PVITL1.Lote in (select t.Cod from TAB_ProdutosGrade g inner join TAB_ProdutosGradeTipo t on t.CodProdutosGrade= g.Cod where 1 = 1 ");

                if (!string.IsNullOrEmpty(colunaGrade))
                {
                    query.AppendLine(" and t.Coluna = '" + colunaGrade.Replace("'", "''") + "'");
                }
                if (!string.IsNullOrEmpty(linhaGrade))
                {
                    query.AppendLine(" and t.Linha = '" + linhaGrade.Replace("'", "''") + "'");
                }

                query.AppendLine(" )");
            }

            // Pre-sales count only when their status is flagged as available in the pre-sale
            // status configuration and their situation is 'N'.
            query.AppendLine(" AND PV1.STATUS in (Select Cod From TAB_PreVendaConfiguradorStatus Where isnull(Disponivel, 0) = 1) ");
            // An item's own company is used when set. A null or zero item company falls back to
            // the pre-sale's company, so items can count for a company other than their header's.
            query.AppendLine(" AND isnull(nullif(IT1.CodEmpresas, 0), PV1.CODEMPRESAS) in (" + codEmpresas + ")");
            query.AppendLine(" AND PV1.Situacao = 'N' ");
            // Pre-sales whose codes are in CodPreVendasDesconsiderar are excluded.
            if (CodPreVendasDesconsiderar != null && CodPreVendasDesconsiderar.Count > 0)
                query.AppendLine(" AND PV1.Cod not in (" + string.Join(",", CodPreVendasDesconsiderar.ToArray()) + ") ");
            query.AppendLine("), 0) ");

            return query.ToString();
        }
        /// <summary>
        /// Returns the undelivered quantity on open sales orders as a correlated subquery, 0 when
        /// nothing matches. The join to TAB_PEDIDOSSTATUS lets the status's DISPONIVEL flag decide
        /// inclusion.
        /// </summary>
        public string QueryPedidosVendaSQL(string codEmpresas, string aliasProduto = "prod.Cod", string aliasProdutoLote = "", string aliasGrupo = "", string linhaGrade = "", string colunaGrade = "")
        {
            var query = new StringBuilder();

            // Each item contributes its quantity minus what was delivered, with a null delivery
            // counted as 0. Example: 10 ordered and 4 delivered adds 6.
            query.Append(" ISNULL((SELECT SUM(IT1.QUANTIDADE - isnull(IT1.QUANTIDADEENTREGUE,0)) AS QUANTIDADE ");
            query.AppendLine("         FROM TAB_PEDIDOSITENS IT1 ");
            query.AppendLine("         INNER JOIN TAB_PEDIDOS PED1 ON PED1.COD = IT1.CODPEDIDOS ");
            query.AppendLine("         INNER JOIN TAB_PEDIDOSSTATUS ST1 on ST1.COD = PED1.STATUS ");
            // The item-lot table is joined when a lot expression or a grid line or column is
            // given, since both filters below read LT1.Lote.
            if (!string.IsNullOrWhiteSpace(aliasProdutoLote) || !string.IsNullOrWhiteSpace(linhaGrade) || !string.IsNullOrWhiteSpace(colunaGrade))
                query.AppendLine(" INNER JOIN TAB_PEDIDOSITENSLOTE LT1 ON LT1.CODPEDIDOSITENS = IT1.COD");
            if (string.IsNullOrWhiteSpace(aliasGrupo))
                query.AppendLine(" WHERE IT1.CODPRODUTOS = " + aliasProduto);
            else
            {
                query.AppendLine(" INNER JOIN TAB_PRODUTOS AS PROD1 ON PROD1.COD = IT1.CODPRODUTOS ");
                query.AppendLine(" INNER JOIN TAB_PRODUTOSGRUPOS GRUP1 ON GRUP1.COD = PROD1.CODPRODUTOSGRUPOS ");
                query.AppendLine(" WHERE GRUP1.NIVEL LIKE " + aliasGrupo + " + '%' ");
            }
            // Only sales orders (TIPO 'V') in situation 'N' whose status is available count, and
            // status code 2 is always left out.
            query.AppendLine(" AND PED1.TIPO = 'V' ");
            query.AppendLine(" AND PED1.SITUACAO = 'N' ");
            query.AppendLine(" AND ST1.DISPONIVEL = 1 ");
            query.AppendLine(" AND PED1.Status <> 2 ");
            query.AppendLine(" AND PED1.CODEMPRESAS in (" + codEmpresas + ")");
            // This list excludes order items by item code, not whole orders.
            if (CodPedidosItensVendaDesconsiderar != null && CodPedidosItensVendaDesconsiderar.Count > 0)
                query.AppendLine(" AND IT1.Cod NOT IN (" + string.Join(",", CodPedidosItensVendaDesconsiderar.ToArray()) + ") ");
            // With aliasProdutoLote, the item's lot must equal the outer query's lot expression.
            if (!string.IsNullOrWhiteSpace(aliasProdutoLote))
                query.AppendLine(" AND LT1.Lote = " + aliasProdutoLote);
            if (!string.IsNullOrEmpty(colunaGrade) || !string.IsNullOrEmpty(linhaGrade))
            {
                query.AppendLine(" AND LT1.Lote in (select t.Cod from TAB_ProdutosGrade g inner join TAB_ProdutosGradeTipo t on t.CodProdutosGrade= g.Cod where 1 = 1 ");

                if (!string.IsNullOrEmpty(colunaGrade))
                {
                    query.AppendLine(" and t.Coluna = '" + colunaGrade.Replace("'", "''") + "'");
                }
                if (!string.IsNullOrEmpty(linhaGrade))
                {
                    query.AppendLine(" and t.Linha = '" + linhaGrade.Replace("'", "''") + "'");
                }

                query.AppendLine(" )");
            }
            query.AppendLine("), 0) ");

            return query.ToString();
        }
        /// <summary>
        /// Shared builder for purchase-order subqueries; tipo 0 selects the pending quantity, tipo
        /// 1 a pending cost per unit. Apart from the SELECT head and TIPO 'C', the filters match
        /// the sales-order query, without exclusion lists or lot and grid filters.
        /// </summary>
        private string QueryPedidosCompraSQL(int tipo, string codEmpresas, string aliasProduto = "prod.Cod", string aliasGrupo = "")
        {
            var query = new StringBuilder();

            if (tipo == 0) // Quantidades
            {
                query.Append(" ISNULL((SELECT SUM(IT1.QUANTIDADE - isnull(IT1.QUANTIDADEENTREGUE,0)) AS QUANTIDADE ");
            }
            else if (tipo == 1) // Valor - Custo
            {
                // When the pending total is positive, each item's ValorTotal is prorated to its
                // undelivered share and the sum is divided by the total pending quantity. Example:
                // 10 units at 100 with 5 delivered gives 50, plus 4 units at 80 undelivered gives
                // 80, so 130/9 ≈ 14.44. Otherwise the prorated sum is divided by the total ordered
                // quantity.
                query.Append(" ISNULL((SELECT CASE WHEN SUM(IT1.Quantidade - isnull(IT1.QuantidadeEntregue, 0)) > 0 Then (SUM((IT1.ValorTotal) * (IT1.Quantidade - isnull(IT1.QuantidadeEntregue, 0)) / IT1.Quantidade) / SUM(IT1.Quantidade - isnull(IT1.QuantidadeEntregue, 0))) ELSE (SUM((IT1.ValorTotal) * (IT1.Quantidade - isnull(IT1.QuantidadeEntregue, 0)) / IT1.Quantidade) / SUM(IT1.Quantidade)) End as ValorPC ");
            }

            query.AppendLine(" FROM TAB_PEDIDOSITENS IT1 ");
            query.AppendLine(" INNER JOIN TAB_PEDIDOS PED1 ON PED1.COD = IT1.CODPEDIDOS ");
            query.AppendLine(" INNER JOIN TAB_PEDIDOSSTATUS ST1 on ST1.COD = PED1.STATUS ");
            if (string.IsNullOrWhiteSpace(aliasGrupo))
                query.AppendLine(" WHERE IT1.CODPRODUTOS = " + aliasProduto);
            else
            {
                query.AppendLine(" INNER JOIN TAB_PRODUTOS AS PROD1 ON PROD1.COD = IT1.CODPRODUTOS ");
                query.AppendLine(" INNER JOIN TAB_PRODUTOSGRUPOS GRUP1 ON GRUP1.COD = PROD1.CODPRODUTOSGRUPOS ");
                query.AppendLine(" WHERE GRUP1.NIVEL LIKE " + aliasGrupo + " + '%' ");
            }
            query.AppendLine(" AND PED1.TIPO = 'C' ");
            query.AppendLine(" AND PED1.SITUACAO = 'N' ");
            query.AppendLine(" AND ST1.DISPONIVEL = 1 ");
            query.AppendLine(" AND PED1.Status <> 2 ");
            query.AppendLine(" AND PED1.CODEMPRESAS in (" + codEmpresas + ") ");
            query.AppendLine("), 0) ");
            return query.ToString();
        }
        /// <summary>
        /// Pending purchase quantity; this is the form QuerySQL uses for the PC term.
        /// </summary>
        public string QueryQuantidadePedidosCompraSQL(string codEmpresas, string aliasProduto = "prod.Cod", string aliasGrupo = "")
        {
            return QueryPedidosCompraSQL(0,codEmpresas,aliasProduto,aliasGrupo);
        }
        /// <summary>
        /// Average cost of the pending purchase quantity, built by the same shared method with tipo
        /// 1.
        /// </summary>
        public string QueryValorPedidosCompraSQL(string codEmpresas, string aliasProduto = "prod.Cod", string aliasGrupo = "")
        {
            return QueryPedidosCompraSQL(1, codEmpresas, aliasProduto, aliasGrupo);
        }

        /// <summary>
        /// Returns the outstanding balance of future-delivery sales (Tipo 1, situation 'N'),
        /// matched to companies through the note's CodEmpresas.
        /// </summary>
        public string QueryVendaEntregaFuturaSQL(string codEmpresas, string aliasProduto = "prod.Cod", string aliasGrupo = "")
        {
            var query = new StringBuilder();

            query.Append(" ISNULL(( ");
            query.AppendLine(" ( ");
            query.AppendLine(" Select ");
            // Balance = (future quantity minus future returns) minus (shipments minus shipment
            // returns). Example: 100 sold, 10 returned, 30 shipped, 5 shipped back gives 90 - 25 =
            // 65. A NULL sum, when no row matches, becomes 0 through the outer ISNULL.
            query.AppendLine(" sum(vf.QuantidadeFutura - vf.DevolucaoFutura) - sum(vf.RemessaFutura - vf.DevolucaoRemessaFutura) as SaldoVendaFutura ");
            query.AppendLine(" From TAB_ProdutosVendaCompraFutura vf ");
            query.AppendLine(" Inner Join TAB_Notas nt on nt.Cod = vf.CodNotas ");
            if (string.IsNullOrWhiteSpace(aliasGrupo))
                query.AppendLine(" WHERE vf.CodProdutos = " + aliasProduto);
            else
            {
                query.AppendLine(" INNER JOIN TAB_PRODUTOS AS PROD1 ON PROD1.COD = vf.CodProdutos  ");
                query.AppendLine(" INNER JOIN TAB_PRODUTOSGRUPOS GRUP1 ON GRUP1.COD = PROD1.CODPRODUTOSGRUPOS ");
                query.AppendLine(" WHERE GRUP1.NIVEL LIKE " + aliasGrupo + " + '%' ");
            }
            query.AppendLine(" And nt.CodEmpresas in (" + codEmpresas + ")");
            query.AppendLine(" And vf.Situacao = 'N' ");
            query.AppendLine(" And vf.Tipo = 1 ");
            query.AppendLine(" )");
            query.AppendLine(") ,0) ");
            return query.ToString();

        }
        /// <summary>
        /// Shared builder for future-delivery purchases (Tipo 0). Tipo 0 returns the same balance
        /// formula as the sale version; tipo 1 returns a cost figure. Both join the note item, so
        /// only future records tied to a note item are counted.
        /// </summary>
        private string QueryCompraEntregaFuturaSQL(int tipo, string codEmpresas, string aliasProduto = "prod.Cod", string aliasGrupo = "")
        {
            var query = new StringBuilder();

            if (tipo == 0) // Quantidades
            {
                query.Append(" ISNULL((");
                query.AppendLine(" (");
                query.AppendLine(" Select ");
                query.AppendLine(" sum(vf.QuantidadeFutura - vf.DevolucaoFutura) - sum(vf.RemessaFutura - vf.DevolucaoRemessaFutura) as SaldoVendaFutura ");
            }
            else if (tipo == 1) // Valor - Custo
            {
                query.Append(" ISNULL ((");
                query.AppendLine(" (");
                // The cost is computed only when the note items' net quantity and the pending
                // balance are both positive; otherwise the CASE returns 0.
                query.AppendLine(" Select case when isnull(Sum(it.QuantidadeLiquida),0) > 0 And ");
                query.AppendLine(" isnull(sum(vf.QuantidadeFutura - vf.DevolucaoFutura) - sum(vf.RemessaFutura - vf.DevolucaoRemessaFutura), 0) > 0 then ");
                // Expenses, freight, ST, IPI and surcharges minus discount are summed as they
                // stand and then added to the unit value of the pending balance: the sum of
                // ValorUnitario times the pending quantity, divided by the balance. Example: unit
                // value 10 on 5 pending gives 50/5 = 10, so extras of 3 give 13. The result is
                // converted to decimal(18, 6).
                query.AppendLine(" convert(decimal(18, 6), sum((isnull(it.ValorDespesas,0) ");
                query.AppendLine(" + isnull(it.ValorFrete,0) + isnull(it.ValorSubstituicaoTributaria,0) + isNull(it.ValorIPI,0) ");
                query.AppendLine(" + isnull(it.ValorAcrescimo,0) - isnull(it.ValorDesconto,0))) ");
                query.AppendLine(" + (sum(it.ValorUnitario * (isnull(vf.QuantidadeFutura,0) - isnull(vf.DevolucaoFutura,0) "); // apropriacao da entrada futura da compra
                query.AppendLine(" - isnull(vf.RemessaFutura,0) + isnull(vf.DevolucaoRemessaFutura,0))) ");
                query.AppendLine(" / isnull(sum(vf.QuantidadeFutura - vf.DevolucaoFutura) - sum(vf.RemessaFutura - vf.DevolucaoRemessaFutura),0) ");
                query.AppendLine(" )) ");
                query.AppendLine(" else 0 end ");
            }
            // The FROM, joins and filters are shared by both tipos; only the SELECT head above
            // differs.
            query.AppendLine(" From TAB_ProdutosVendaCompraFutura vf ");
            query.AppendLine(" Inner Join TAB_Notas nt on nt.Cod = vf.CodNotas ");
            query.AppendLine(" Inner Join TAB_NotasItens it on it.Cod = vf.CodNotasItens ");
            if (string.IsNullOrWhiteSpace(aliasGrupo))
                query.AppendLine(" WHERE vf.CodProdutos = " + aliasProduto);
            else
            {
                query.AppendLine(" INNER JOIN TAB_PRODUTOS AS PROD1 ON PROD1.COD = vf.CodProdutos  ");
                query.AppendLine(" INNER JOIN TAB_PRODUTOSGRUPOS GRUP1 ON GRUP1.COD = PROD1.CODPRODUTOSGRUPOS ");
                query.AppendLine(" WHERE GRUP1.NIVEL LIKE " + aliasGrupo + " + '%' ");
            }
            query.AppendLine(" And nt.CodEmpresas in (" + codEmpresas + ")");
            query.AppendLine(" And vf.Situacao = 'N' ");
            query.AppendLine(" And vf.Tipo = 0 ");
            query.AppendLine(" )");
            query.AppendLine(" ) ,0) ");
            return query.ToString();

        }
        /// <summary>
        /// Pending quantity of future-delivery purchases; this is the form QuerySQL uses for the CF
        /// term.
        /// </summary>
        public string QueryQuantidadeCompraEntregaFuturaSQL(string codEmpresas, string aliasProduto = "prod.Cod", string aliasGrupo = "")
        {
            return QueryCompraEntregaFuturaSQL(0, codEmpresas, aliasProduto, aliasGrupo);
        }
        /// <summary>
        /// Cost figure for future-delivery purchases, built by the shared method with tipo 1.
        /// </summary>
        public string QueryValorCompraEntregaFuturaSQL(string codEmpresas, string aliasProduto = "prod.Cod", string aliasGrupo = "")
        {
            return QueryCompraEntregaFuturaSQL(1, codEmpresas, aliasProduto, aliasGrupo);
        }

        /// <summary>
        /// Sums the finished-product quantity of production records for the product, or for its
        /// group by NIVEL prefix, as a correlated subquery that returns 0 when nothing matches.
        /// </summary>
        public string QueryProducaoSQL(string codEmpresas, string aliasProduto = "prod.Cod", string aliasGrupo = "")
        {
            var query = new StringBuilder();

            query.Append("  ISNULL((SELECT ISNULL(SUM(pro1.QuantidadeProdutoPronto),0) as QUANTIDADE ");
            query.AppendLine(" FROM TAB_Producao pro1 ");
            if (string.IsNullOrWhiteSpace(aliasGrupo))
                query.AppendLine(" WHERE pro1.CODPRODUTOPRONTO = " + aliasProduto);
            else
            {
                query.AppendLine(" INNER JOIN TAB_PRODUTOS AS PROD1 ON PROD1.COD = pro1.CODPRODUTOPRONTO ");
                query.AppendLine(" INNER JOIN TAB_PRODUTOSGRUPOS GRUP1 ON GRUP1.COD = PROD1.CODPRODUTOSGRUPOS ");
                query.AppendLine(" WHERE GRUP1.NIVEL LIKE " + aliasGrupo + " + '%' ");
            }
            // Production records with status 2 are left out, and only the listed companies count.
            query.AppendLine(" And pro1.CodProducaoStatus <> 2 ");
            query.AppendLine(" And pro1.CODEMPRESAS in (" + codEmpresas + ")");
            query.AppendLine("), 0) ");

            return query.ToString();
        }
    }
}
