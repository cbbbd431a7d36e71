/*
 * Rebuilds a company's stock ledger (kardex) for a set of stock types, optional category, group
 * and product lists, and a start date, either as a preview (Simular) or written to the database
 * (Reprocessar). Both paths run Processsar. It validates the filters, loads the matching view rows
 * and records every loaded Cod for deletion. It then drops adjustment and note-cancellation rows
 * into an ignore list, attaches per-unit cost history from note items, and calls AjustaKardex.
 * Reprocessar then, in one transaction, writes note item costs, rewrites each row through
 * EstoqueKarkex.AtualizaKardex, updates TAB_ProdutosEstoque balances and deletes the loaded rows
 * by Cod, and after the commit requests automatic price updates. The filter and the Cod lists are
 * instance state, so each public entry sets filtros before any query runs.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras;
using System.Data.Entity;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;
using System;
using System.Text;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    public partial class EstoqueKardexReprocessar : EntidadeRNInconformidade
    {
        /// <summary>
        /// Filter set by each public entry point; ValidarFiltros, MontaFiltros,
        /// RemoverRegistrosAcerto and AjustaKardexHistorico all read it, so it must be assigned
        /// before Processsar or BuscarRegistros runs.
        /// </summary>
        Entidades.EstoqueKardexReprocessar filtros;
        /// <summary>
        /// Context used for every read and write here, including the transaction; when the
        /// constructor receives a context, all work joins the caller's unit of work.
        /// </summary>
        DataBaseEntities db = null;
        /// <summary>
        /// Cods of every row loaded by BuscarRegistros, captured before any row is removed from the
        /// in-memory list, so RemoveRegistrosKardex also deletes the rows that were dropped and not
        /// rewritten.
        /// </summary>
        List<int> codKardexRemover = new List<int>();
        /// <summary>
        /// Cods of adjustment and note rows taken out of the list; the previous-balance lookups
        /// skip these Cods so a dropped row never serves as the prior stock or cost.
        /// </summary>
        List<int> codKardexRegistrosDesconsiderar = new List<int>();
        /// <summary>
        /// Products whose selling price is recalculated by Reprocessar after its transaction
        /// commits; each entry supplies a company and a product code.
        /// </summary>
        List<MV_ProdutosAtualizar> produtosAtualizarPreco = new List<MV_ProdutosAtualizar>();
        /// <summary>
        /// Set by AtualizaValoresEstoque when a lot's final balance finds no TAB_ProdutosEstoque
        /// row; processing continues, so callers read this flag afterwards to learn that some
        /// balances were not written.
        /// </summary>
        public bool OcorreuErroReprocessamentoProducoes = false;

        /// <summary>
        /// Uses the given context when one is passed; with null it creates its own
        /// DataBaseEntities.
        /// </summary>
        public EstoqueKardexReprocessar(DataBaseEntities db)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        /// <summary>
        /// Preview path: runs the same recalculation as Reprocessar but performs no write,
        /// returning the rebuilt rows newest first plus the lot balances that differ from what is
        /// stored.
        /// </summary>
        public Tuple<List<MV_EstoqueKardex>, List<MV_EstoqueKardexDivergente>> Simular(Entidades.EstoqueKardexReprocessar estoqueKardexReprocessar)
        {
            filtros = estoqueKardexReprocessar;

            List<MV_EstoqueKardex> kardex = Processsar();

            // Fills EstoqueGeral, the running total across all lots of a product; only this
            // preview path computes it.
            AjustaKardexTotalGeral(ref kardex);

            // Descending Cod puts the newest movement first for display; CarregaKardexDivergente
            // orders each group itself, so this sort does not change its result.
            kardex = kardex.OrderByDescending(x => x.Cod).ToList();

            // Compares, per company, stock type, product and lot, the newest recalculated balance
            // with the stored one.
            List<MV_EstoqueKardexDivergente> estoqueKardexDivergente = CarregaKardexDivergente(ref kardex);
            return new Tuple<List<MV_EstoqueKardex>, List<MV_EstoqueKardexDivergente>>(kardex, estoqueKardexDivergente);
        }

        /// <summary>
        /// Persisting path: recalculates with Processsar, then writes note costs, kardex rows and
        /// stock balances and deletes the loaded rows inside one transaction, and finally triggers
        /// automatic price updates.
        /// </summary>
        public void Reprocessar(Entidades.EstoqueKardexReprocessar estoqueKardexReprocessar)
        {
            try
            {
                // With change detection off, only the properties explicitly flagged IsModified in
                // AtualizaValoresNotas and AtualizaValoresEstoque are written; the finally block
                // restores it even when an exception escapes.
                db.Configuration.AutoDetectChangesEnabled = false;
                filtros = estoqueKardexReprocessar;

                // Validation and the full recalculation happen before the transaction opens, so a
                // filter error or a note-cancellation error throws before anything is written.
                List<MV_EstoqueKardex> kardex = Processsar();
                using (var transaction = db.Database.BeginTransaction())
                {
                    bool transacaoConfirmada = false;
                    try
                    {
                        // Note item costs are saved first, on their own, before the kardex rows
                        // are rewritten.
                        AtualizaValoresNotas(ref kardex);
                        db.SaveChanges();

                        // AtualizaValoresKardex saves after each row, while AtualizaValoresEstoque
                        // only flags properties, so the SaveChanges that follows is what persists
                        // the stock balances.
                        AtualizaValoresKardex(ref kardex);
                        AtualizaValoresEstoque(ref kardex);

                        db.SaveChanges();

                        // Deletion comes after the rewritten values are saved, so within the
                        // transaction the old rows, found by the Cods captured in Processsar, are
                        // removed last.
                        RemoveRegistrosKardex();

                        transaction.Commit();
                        // The flag is set right after the commit so that a failure during the
                        // price updates below does not try to roll back a transaction that has
                        // already been committed; that failure is still wrapped and rethrown.
                        transacaoConfirmada = true;

                        //Atualiza preco de venda dos produtos
                        AtualizaProdutosPreco atualizaProdutosPreco = new AtualizaProdutosPreco(null);
                        // Runs once per queued product after the ledger changes are committed;
                        // each call passes the product's company and code and follows the general
                        // configurator setting.
                        foreach (MV_ProdutosAtualizar produtoAtualizar in produtosAtualizarPreco)
                        {
                            atualizaProdutosPreco.AtualizarPrecosAutomaticamente
                                (
                                 0
                                ,produtoAtualizar.CodEmpresas
                                ,ConfiguracaoAtualizarPrecosAutomaticamente.SegueConfiguradorGeral
                                ,produtoAtualizar.CodProdutos
                                ,null
                                ,true
                                ,0
                                );
                        }
                    }
                    catch (Exception e)
                    {
                        // Rollback only happens while the transaction is still open; either way
                        // the error reaches the caller as a RegraDeNegocioException carrying the
                        // inner exception and its message.
                        if (!transacaoConfirmada)
                            transaction.Rollback();
                        throw new Util.UI.Mensagens.Exception.RegraDeNegocioException(e.Message, e);
                    }
                }
            }
            finally
            {
                // Restored in every outcome because the same context may be shared with the
                // caller.
                db.Configuration.AutoDetectChangesEnabled = true;
            }
        }

        /// <summary>
        /// Order matters here. The Cods are captured before any removal, so dropped rows are still
        /// deleted later. Removal happens before AjustaKardexHistorico, so no cost history is built
        /// for dropped rows. AjustaKardex runs last on the filtered list with its history attached.
        /// </summary>
        private List<MV_EstoqueKardex> Processsar()
        {
            // Adds a rule violation for each missing or disallowed filter value and then hands
            // them to VerificaInconformidades.
            ValidarFiltros();

            List<MV_EstoqueKardex> kardex = BuscarRegistros();
            if (kardex == null)
                return null;

            codKardexRemover = kardex.Select(x => x.Cod).ToList();

            // Adjustment rows go first, then cancelled-note rows; both add their Cods to
            // codKardexRegistrosDesconsiderar.
            RemoverRegistrosAcerto(ref kardex);
            RemoverRegistrosNotas(ref kardex);

            AjustaKardexHistorico(ref kardex);

            AjustaKardex(ref kardex);

            return kardex;
        }

        /// <summary>
        /// Rewrites the selected rows in chronological order without recalculating anything. The
        /// rows are sorted by Data, then Cod, numbered 1..n in that order, passed to
        /// AtualizaValoresKardex, and then the rows loaded by Cod are deleted. Unlike Simular and
        /// Reprocessar, it does not call ValidarFiltros.
        /// </summary>
        public void AjustaOrdemKardex(Entidades.EstoqueKardexReprocessar estoqueKardexReprocessar)
        {
            try
            {
                filtros = estoqueKardexReprocessar;

                List<MV_EstoqueKardex> kardex = BuscarRegistros();
                if (kardex == null)
                    return;

                // The Cods are captured before the renumbering below overwrites Cod, so the delete
                // still targets the rows as they were loaded.
                codKardexRemover = kardex.Select(x => x.Cod).ToList();

                // Example: rows with Cod 50 on day 1, Cod 35 on day 2 and Cod 40 on day 2 sort as
                // 50, 35, 40 and become Cod 1, 2, 3.
                kardex = kardex.OrderBy(x => x.Data).ThenBy(x => x.Cod).ToList();
                int cod = 1;
                kardex.ForEach(x => x.Cod = cod++);


                // Change detection is switched off only after the read, so the query above is
                // unaffected.
                db.Configuration.AutoDetectChangesEnabled = false;
                using (var transaction = db.Database.BeginTransaction())
                {
                    try
                    {
                        AtualizaValoresKardex(ref kardex);
                        RemoveRegistrosKardex();
                        transaction.Commit();
                    }
                    catch (Exception e)
                    {
                        // The inner catch rolls back and wraps the error; the outer catch below
                        // wraps whatever reaches it again.
                        transaction.Rollback();
                        throw new Util.UI.Mensagens.Exception.RegraDeNegocioException(e.Message, e);
                    }
                }
            }
            catch (Exception e)
            {
                throw new Util.UI.Mensagens.Exception.RegraDeNegocioException(e.Message, e);
            }
            finally
            {
                db.Configuration.AutoDetectChangesEnabled = true;
            }
        }

        /// <summary>
        /// Deletes the loaded rows in batches of 500 Cods. Each batch is one SQL command that
        /// removes the TAB_KardexHistoricosCustos rows for those kardex Cods before the TAB_Kardex
        /// rows. An empty list issues no command.
        /// </summary>
        private void RemoveRegistrosKardex()
        {
            if (codKardexRemover.Count > 0)
            {
                StringBuilder sbCodKardex = new StringBuilder();
                for (int i = 0; i < codKardexRemover.Count; i++)
                {
                    sbCodKardex.Append(codKardexRemover[i]);
                    // A batch closes at every 500th Cod and at the last one. Example: 1200 Cods
                    // give commands of 500, 500 and 200; between closes a comma separates the
                    // values for the IN list.
                    if (((i + 1) % 500) == 0 || (i + 1) == codKardexRemover.Count)
                    {
                        string query =
                                String.Format("Delete From TAB_KardexHistoricosCustos Where CodKardex in ({0});", sbCodKardex)
                              + String.Format("Delete From TAB_Kardex Where Cod in ({0});", sbCodKardex);

                        db.Database.ExecuteSqlCommand(query);
                        db.SaveChanges();
                        // Cleared after each batch so the next IN list starts empty.
                        sbCodKardex.Clear();
                    }
                    else
                        sbCodKardex.Append(",");
                }
            }
        }

        /// <summary>
        /// Every check that fails adds its own rule, so several messages can be reported together
        /// before VerificaInconformidades runs.
        /// </summary>
        private void ValidarFiltros()
        {
            if (filtros.CodEmpresas <= 0)
                _inconformidades.Add(new RegraInvalida("Empresa não informada..", ReflectionHelper.RecuperaNomeDaPropriedade<Entidades.EstoqueKardexReprocessar>(x => x.CodEmpresas)));
            if (filtros.TipoEstoque.Count <= 0)
                _inconformidades.Add(new RegraInvalida("Tipo de estoque não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<Entidades.EstoqueKardexReprocessar>(x => x.TipoEstoque)));
            // Only the first stock type is checked for zero and, below, for customer control; the
            // rest of the list is not inspected here.
            if (filtros.TipoEstoque.Count > 0 && filtros.TipoEstoque[0] == 0)
                _inconformidades.Add(new RegraInvalida("Tipo de estoque não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<Entidades.EstoqueKardexReprocessar>(x => x.TipoEstoque)));
            if (filtros.DataInicial == DateTime.MinValue)
                _inconformidades.Add(new RegraInvalida("Data inicial não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<Entidades.EstoqueKardexReprocessar>(x => x.DataInicial)));
            // The configuration lookup runs only when a positive first stock type exists, so an
            // empty or zero list never reaches it.
            if (filtros.TipoEstoque.Count > 0 && filtros.TipoEstoque[0] > 0 && db.ConfGeral.TipoEstoqueControlaCliente(filtros.TipoEstoque[0]))
                _inconformidades.Add(new RegraInvalida("Não é permitido o reprocessamento do kardex quando o tipo de estoque controla cliente.", ReflectionHelper.RecuperaNomeDaPropriedade<Entidades.EstoqueKardexReprocessar>(x => x.TipoEstoque)));

            VerificaInconformidades();
        }

        /// <summary>
        /// Loads every kardex view row matching the filters, including the start date and the
        /// optional movement period.
        /// </summary>
        private List<MV_EstoqueKardex> BuscarRegistros()
        {
            IQueryable<MV_EstoqueKardex> q = QueryMVEstoqueKardex();

            System.Linq.Expressions.Expression<Func<MV_EstoqueKardex, bool>> exp = MontaFiltros();

            // AsExpandable lets LinqKit expand the predicate combined by PredicateBuilder so
            // Entity Framework can translate it to SQL.
            q = q.AsExpandable().Where(exp);
            return q.ToList();
        }

        /// <summary>
        /// Builds a product-wide inventory snapshot as of a given kardex row, for cost
        /// calculations. The product's latest earlier row gives the average cost. Then, for each
        /// lot of the product, its latest earlier row with positive stock is taken, and the lots
        /// are summed into one MV_InventarioProduto. It returns null when no lot had positive stock
        /// before the row.
        /// </summary>
        private
            MV_InventarioProduto
            RetornaEstoqueParaCustos(List<MV_EstoqueKardex> kardexVirtual, List<MV_EstoqueKardex> kardex, int codProdutos, DateTime? data, int codKArdex, List<int> codKardexRegistrosDesconsiderar, int codNotas)
        {

            List<MV_EstoqueKardex> kardexProdutoLote = new List<MV_EstoqueKardex>();


            // An earlier row must have a lower Cod, a DataReduzida no later than data, a note
            // other than codNotas when one is given, and a Cod not in the ignore list. The
            // projection creates new objects holding only Cod, Custo, CustoMedio and EstoqueAtual,
            // so later assignments never change the rows in kardexVirtual.
            MV_EstoqueKardex kardexAnterior = kardexVirtual
                .Where(k => k.CodProdutos == codProdutos && k.Cod < codKArdex
                                    && k.DataReduzida <= data
                                    && (codNotas <= 0 || k.CodNotas != codNotas)
                                    && !codKardexRegistrosDesconsiderar.Contains(k.Cod))
                .Select(k => new MV_EstoqueKardex() { Cod = k.Cod, Custo = k.Custo, CustoMedio = k.CustoMedio, EstoqueAtual = k.EstoqueAtual })
                .OrderByDescending(o => o.Cod).FirstOrDefault();

            decimal custoMedio = 0;
            if (kardexAnterior != null)
            {
                // If that row was already recalculated in kardex, its new Custo and CustoMedio
                // replace the snapshot values; stock is left as found.
                AtualizaRegistroProcessado(ref kardexAnterior, kardex, false, true);
                custoMedio = kardexAnterior.CustoMedio.GetValueOrDefault();
            }



            // Only non-empty lots of the product are considered, each once.
            List<string> lotes = kardexVirtual
                .Where(k => k.CodProdutos == codProdutos && k.Lote != "")
                .Select(y => y.Lote)
                .Distinct().ToList();

            foreach (var lote in lotes)
            {
                //PEGA ULTIMA MOVIMENTACAO ANTIRIOR AO KARDEX COM PRODUTO X E LOTE X
                MV_EstoqueKardex estoqueAnterior = kardexVirtual
                    .Where(k => lote.Equals(k.Lote) && k.Cod < codKArdex
                                     && k.DataReduzida <= data
                                     && (codNotas <= 0 || k.CodNotas != codNotas)
                                    && !codKardexRegistrosDesconsiderar.Contains(k.Cod))
                    .Select(k => new MV_EstoqueKardex() { Cod = k.Cod, Custo = k.Custo, CustoMedio = k.CustoMedio, EstoqueAtual = k.EstoqueAtual })
                    .OrderByDescending(o => o.Cod).FirstOrDefault();
                // Lots with zero or negative stock before the row add nothing to the snapshot.
                if (estoqueAnterior != null && estoqueAnterior.EstoqueAtual > 0)
                {
                    // Each lot is valued at the product-wide average cost found above; then only
                    // its stock is refreshed from a processed row, so that cost is not
                    // overwritten.
                    estoqueAnterior.CustoMedio = custoMedio;
                    AtualizaRegistroProcessado(ref estoqueAnterior, kardex, true, false);
                    kardexProdutoLote.Add(estoqueAnterior);
                }
            }


            // Example: lot A with 10 units and lot B with 5, both at average cost 4, give
            // EstoqueAtual 15, ValorEstoque 60 and CustoMedio 60 / 15 = 4.
            MV_InventarioProduto inventario = kardexProdutoLote.GroupBy(g => new { g.CodProdutos }).Select(g => new MV_InventarioProduto()
            {
                CodProdutos = g.Key.CodProdutos,
                EstoqueAtual = g.Sum(x => x.EstoqueAtual).GetValueOrDefault(),
                ValorEstoque = g.Sum(x => x.EstoqueAtual * x.CustoMedio).GetValueOrDefault(),
                CustoMedio = g.Sum(x => x.EstoqueAtual) > 0 ? g.Sum(x => x.EstoqueAtual * x.CustoMedio).GetValueOrDefault() / g.Sum(x => x.EstoqueAtual).GetValueOrDefault() : 0
            }).FirstOrDefault();


            return inventario;
        }

        /// <summary>
        /// Finds the balance just before codPrimeiraLinha for one company, stock type, product and
        /// lot. It takes the latest earlier row on or before data that is not in the ignore list,
        /// refreshes its stock and cost from recalculated rows, and returns null when no earlier
        /// row exists.
        /// </summary>
        private MV_EstoqueKardex RetornaEstoqueAnterior(List<MV_EstoqueKardex> kardexVirtual, List<MV_EstoqueKardex> kardex, int codEmpresa, byte? tipoEstoque, int codProduto, string lote, int codPrimeiraLinha, DateTime? data, List<int> codKardexRegistrosDesconsiderar, byte metodoAtualizacaoCusto)
        {
            List<MV_EstoqueKardex> kardexVirtualFilter = kardexVirtual;

            MV_EstoqueKardex estoqueAnterior = kardexVirtualFilter
                .Where(k => k.CodEmpresas == codEmpresa && k.TipoEstoque == tipoEstoque
                                     && k.CodProdutos == codProduto && k.Lote.Equals(lote)
                                     && k.Cod < codPrimeiraLinha
                                     && k.DataReduzida <= data
                                    && !codKardexRegistrosDesconsiderar.Contains(k.Cod))
                .Select(k => new MV_EstoqueKardex() { Cod = k.Cod, Custo = k.Custo, CustoMedio = k.CustoMedio, EstoqueAtual = k.EstoqueAtual })
                .OrderByDescending(o => o.Cod).FirstOrDefault();

            // Stock is refreshed first, from the lot's own row, if that row has already been
            // recalculated.
            if (estoqueAnterior != null)
                AtualizaRegistroProcessado(ref estoqueAnterior, kardex, true, false);

            if (estoqueAnterior != null)
            {
                // For a lot row with costing method 0, the cost comes from the latest earlier row
                // of the product in any lot. Any row matching the lot filter also matches this
                // wider filter, so that lookup always finds a row.
                if (!string.IsNullOrEmpty(lote) && metodoAtualizacaoCusto == 0)
                {
                    var estoqueAnteriorCusto = kardexVirtualFilter
                        .Where(k => k.CodEmpresas == codEmpresa && k.TipoEstoque == tipoEstoque
                                             && k.CodProdutos == codProduto
                                             && k.Cod < codPrimeiraLinha
                                             && k.DataReduzida <= data
                                            && !codKardexRegistrosDesconsiderar.Contains(k.Cod))
                        .Select(k => new
                        {
                            k.Cod,
                            k.Custo,
                            k.CustoMedio
                        })
                        .OrderByDescending(o => o.Cod).FirstOrDefault();

                    // Cod is moved to the product-level row so the refresh below picks up that
                    // row's recalculated cost, while EstoqueAtual stays the lot's own balance.
                    estoqueAnterior.Cod = estoqueAnteriorCusto.Cod;
                    estoqueAnterior.Custo = estoqueAnteriorCusto.Custo;
                    estoqueAnterior.CustoMedio = estoqueAnteriorCusto.CustoMedio;

                }

                // Replaces Custo and CustoMedio with the recalculated values when the row named by
                // Cod has been processed.
                AtualizaRegistroProcessado(ref estoqueAnterior, kardex, false, true);
            }

            return estoqueAnterior;
        }

        /// <summary>
        /// Loads one product's rows under the same company, stock type and list filters;
        /// MontaFiltros then omits the start date and movement period, so the product's whole
        /// history is returned.
        /// </summary>
        private List<MV_EstoqueKardex> RetornaMovimentoKardexProduto(int codProdutos)
        {
            IQueryable<MV_EstoqueKardex> q = QueryMVEstoqueKardex();

            System.Linq.Expressions.Expression<Func<MV_EstoqueKardex, bool>> exp = MontaFiltros(codProdutos);

            q = q.AsExpandable().Where(exp);
            return q.ToList();
        }

        /// <summary>
        /// Builds the row predicate from filtros, starting from an always-true expression and
        /// adding one And per condition. Rows whose stock type controls customers are always
        /// excluded. Null category or group codes are compared as 0.
        /// </summary>
        private System.Linq.Expressions.Expression<Func<MV_EstoqueKardex, bool>> MontaFiltros(int codProdutos = 0)
        {
            System.Linq.Expressions.Expression<Func<MV_EstoqueKardex, bool>> exp = PredicateBuilder.True<MV_EstoqueKardex>();

            Permissao permissao = new Permissao(db);

            exp = exp.And(x => x.CodEmpresas == filtros.CodEmpresas);
            exp = exp.And(x => filtros.TipoEstoque.Contains((int)x.TipoEstoque));
            exp = exp.And(x => x.TipoEstoqueControlaCliente.Equals("N"));

            if (filtros.CodCategorias != null && filtros.CodCategorias.Count > 0)
                exp = exp.And(x => filtros.CodCategorias.Contains(x.CodCategorias ?? 0));
            if (filtros.CodProdutosGrupos != null && filtros.CodProdutosGrupos.Count > 0)
                exp = exp.And(x => filtros.CodProdutosGrupos.Contains(x.CodProdutosGrupos ?? 0));
            if (filtros.CodProdutos != null && filtros.CodProdutos.Count > 0)
                exp = exp.And(x => filtros.CodProdutos.Contains(x.CodProdutos));
            // A positive codProdutos narrows to that single product and also disables the date
            // filters below.
            if (codProdutos > 0)
                exp = exp.And(x => x.CodProdutos == codProdutos);

            if (codProdutos == 0)
            {
                //SE NAO ENTRAR NO FILTRO DE PRODUTOS ADICIONA O PERIODO DO MOVIMENTO
                exp = exp.And(x => x.Data >= filtros.DataInicial);
                // With a movement period, a product is kept only if it has any TAB_Kardex movement
                // in that period for the company and stock types. Example: product 7 moved in the
                // period and product 9 did not, so rows for 9 are excluded even when they fall
                // after DataInicial.
                if (filtros.PeriodoMovimentoKardexInicial.HasValue || filtros.PeriodoMovimentoKardexFinal.HasValue)
                {
                    var movimentoDia = db.TAB_Kardex.Where(k => k.CodEmpresas == filtros.CodEmpresas && filtros.TipoEstoque.Contains((int)k.TipoEstoque))
                                                .Select(k => new { k.Data, k.CodProdutos });

                    if (filtros.PeriodoMovimentoKardexInicial.HasValue)
                        movimentoDia = movimentoDia.Where(x => x.Data >= filtros.PeriodoMovimentoKardexInicial);
                    if (filtros.PeriodoMovimentoKardexFinal.HasValue)
                        movimentoDia = movimentoDia.Where(x => x.Data <= filtros.PeriodoMovimentoKardexFinal);

                    // This runs as its own query immediately; the resulting product codes are
                    // embedded in the main predicate as a Contains list.
                    List<int> movimento = movimentoDia.Select(x => x.CodProdutos).Distinct().ToList();
                    if (movimento != null)
                    {
                        exp = exp.And(x => movimento.Contains(x.CodProdutos));
                    }
                }
            }



            return exp;
        }

        /// <summary>
        /// With RemoverTodos, every adjustment row (Situacao "A") leaves the rebuilt ledger. Its
        /// Cod is still in codKardexRemover, so the stored adjustment is deleted and not rewritten;
        /// with any other option adjustments stay.
        /// </summary>
        private void RemoverRegistrosAcerto(ref List<MV_EstoqueKardex> kardex)
        {
            if (filtros.RegistrosDeAcertos == RegistrosDeAcertos.RemoverTodos)
            {
                codKardexRegistrosDesconsiderar.AddRange(kardex.Where(x => x.Situacao.Equals("A")).Select(x => x.Cod).ToList());
                kardex.RemoveAll(x => x.Situacao.Equals("A"));
            }
        }

        /// <summary>
        /// Takes note-reversal rows out of the rebuild. Cods are gathered first and removed after
        /// the loop, because removing from the list while iterating it would throw. A reversal
        /// whose matching entry is not in the loaded period raises a business error that asks the
        /// user to change the period.
        /// </summary>
        private void RemoverRegistrosNotas(ref List<MV_EstoqueKardex> kardex)
        {
            List<int> itemRemover = new List<int>();

            foreach (var item in kardex)
            {
                // Case 1: a row tied to a note whose situation is "C" is dropped, and another row
                // of the same note must exist in the loaded set.
                if (item.CodNotas.GetValueOrDefault() > 0)
                {
                    if (item.SituacaoNota != null && item.SituacaoNota.Equals("C"))
                    {
                        itemRemover.Add(item.Cod);

                        if (!kardex.Where(x => x.CodNotas == item.CodNotas
                                            && x.Cod != item.Cod) //REMOVER O PROPRIO REGISTRO DO CANCELAMENTO
                                    .Any())
                        {
                            throw new Util.UI.Mensagens.Exception.RegraDeNegocioException(string.Format("Altere o período selecionado, existe o registro da exclusão da nota {0} sem o registro do lançamento da nota no período informado.", item.NumeroNota));
                        }
                    }
                }
                else if (item.Motivo.Contains(EstoqueKarkex.MensagemExclusaoNota) || item.Motivo.Contains(EstoqueKarkex.MensagemCancelamentoNota))
                {
                    itemRemover.Add(item.Cod);

                    if (!kardex.Where(x => x.CodEmpresas == item.CodEmpresas
                                        && x.CodClientes == item.CodClientes
                                        && x.NumeroNota == item.NumeroNota
                                        && x.CodProdutos == item.CodProdutos
                                        && x.Situacao != item.Situacao
                                        && x.Cod != item.Cod
                                        )
                                .Any())
                    {
                        throw new Util.UI.Mensagens.Exception.RegraDeNegocioException(string.Format("Altere o período selecionado, existe o registro da exclusão da nota {0} sem o registro do lançamento da nota no período informado.", item.NumeroNota));
                    }
                }
                else if (item.NumeroNota > 0 && kardex.Where(x => x.NumeroNota == item.NumeroNota
                                                               && x.CodNotas == 0
                                                               && x.Cod != item.Cod)
                                                        .Any())
                {
                    itemRemover.Add(item.Cod);
                }
            }

            if (itemRemover.Count > 0)
            {
                // Dropped Cods also go to the ignore list so the previous-balance lookups skip
                // them.
                codKardexRegistrosDesconsiderar.AddRange(itemRemover);
                kardex.RemoveAll(x => itemRemover.Contains(x.Cod));
            }
        }

        /// <summary>
        /// Attaches per-unit cost components from the note item to each row whose nature updates
        /// cost. A row qualifies if it is an entry ("+") that is not a return against an origin
        /// note, or if its nature updates costs on purchase returns. Every amount is divided by the
        /// item's QuantidadeLiquida. Example: freight 50 over 10 units is 5 per unit. A zero
        /// QuantidadeLiquida throws DivideByZeroException.
        /// </summary>
        private void AjustaKardexHistorico(ref List<MV_EstoqueKardex> kardex)
        {
            // Company cost settings are read once before the loop; a null setting becomes 0 or
            // false.
            var empresa = db.TAB_Empresas.Where(emp => emp.Cod == filtros.CodEmpresas);
            var empresaDebitoCredito = empresa
                .Select(emp => new
                {
                    DiminuirICMSProprioNotaFiscalEntradaCustoProdutos = emp.DiminuirICMSProprioNotaFiscalEntradaCustoProdutos ?? (byte)0
                    ,
                    DiminuirPisCofinsNotaFiscalEntradaCustoProdutos = emp.DiminuirPisCofinsNotaFiscalEntradaCustoProdutos ?? (byte)0
                    ,
                    DiminuirPisCofinsCTECustoProdutos = emp.DiminuirPisCofinsCTECustoProdutos ?? (byte)0
                    , DiminuirICMSCTECustoProdutos = emp.DiminuirICMSCTECustoProdutos ?? false
                    , NaoSomarIPICustoProduto = emp.NaoSomarIPICustoProduto ?? (byte)0
                    , NaoSomarICMSSTCustoProduto = emp.NaoSomarICMSSTCustoProduto ?? false
                    , NaoSomarDiminuirICMSSTCustoProduto = emp.NaoSomarDiminuirICMSSTCustoProduto ?? false
                    , NCMsNaoSomarDiminuirICMSSTCustoProduto = emp.NCMsNaoSomarDiminuirICMSSTCustoProduto
                    , AliquotaPis = emp.AliquotaPIS ?? 0
                    , AliquotaCofins = emp.AliquotaCOFINS ?? 0
                }
                ).FirstOrDefault();

            // The own ICMS, note PIS/COFINS and IPI settings apply when either the general
            // configuration or the company enables them; the CT-e and ST settings come from the
            // company only.
            bool diminuirICMSProprioNotaFiscalEntradaCustoProdutos = (db.ConfGeral.DiminuirICMSProprioNotaFiscalEntradaCustoProdutos.Bool() || empresaDebitoCredito.DiminuirICMSProprioNotaFiscalEntradaCustoProdutos.Bool());

            bool DiminuirPisCofinsNotaFiscalEntradaCustoProdutos = (db.ConfGeral.DiminuirPisCofinsNotaFiscalEntradaCustoProdutos.Bool() || empresaDebitoCredito.DiminuirPisCofinsNotaFiscalEntradaCustoProdutos.Bool());

            bool DiminuirPisCofinsCTECustoProdutos = (empresaDebitoCredito.DiminuirPisCofinsCTECustoProdutos.Bool());

            bool DiminuirICMSCTECustoProduto = (empresaDebitoCredito.DiminuirICMSCTECustoProdutos.Bool());

            bool NaoSomarIPICustoProduto = (db.ConfGeral.NaoSomarIPICustoProduto.Bool() || empresaDebitoCredito.NaoSomarIPICustoProduto.Bool());

            bool NaoSomarICMSSTCustoProduto = empresaDebitoCredito.NaoSomarICMSSTCustoProduto.Bool();

            bool NaoSomarDiminuirICMSSTCustoProduto = empresaDebitoCredito.NaoSomarDiminuirICMSSTCustoProduto.Bool();

            // Example: "8471, 8528," becomes ["8471", "8528"]; empty entries are dropped and
            // spaces trimmed, and a null setting leaves the list null.
            List<string> NCMsNaoSomarDiminuirICMSSTCustoProduto = empresaDebitoCredito.NCMsNaoSomarDiminuirICMSSTCustoProduto?.Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(ncm => ncm.Trim()).ToList();

            foreach (var item in kardex)
            {
                if (item.NaturezaOperacaoAtualizaCusto == true
                    && ((item.ControleTipoEstoque.Equals("+") && item.NaturezaOperacaoDevolucaoNotaOrigem == false)
                        || item.NaturezaOperacaoAtualizarCustosDevolucaoCompra == true))
                {
                    MV_ItensNotas itemNota = RetornaItemNota(item.CodEmpresas, item.CodNotas.GetValueOrDefault(), item.CodProdutos, item.QuantidadeNota.GetValueOrDefault());
                    // Rows whose note item is not found get no cost history.
                    if (itemNota != null)
                    {
                        MV_EstoqueKardexHistoricoCusto historicoCusto = new MV_EstoqueKardexHistoricoCusto();
                        // The history object is attached before it is filled;
                        // AtualizaValoresKardex later copies it into the rewritten kardex row.
                        item.EstoqueKardexHistoricoCusto = historicoCusto;

                        historicoCusto.ValorUnitario = itemNota.ValorUnitario.GetValueOrDefault();
                        historicoCusto.ValorFrete = itemNota.ValorFrete.GetValueOrDefault() / itemNota.QuantidadeLiquida;

                        // Example: CT-e freight 100 over 10 units is 10; with PIS 1.65 and COFINS
                        // 7.6 the reduction is 10 × 9.25 / 100 = 0.925, leaving 9.075.
                        if (DiminuirPisCofinsCTECustoProdutos)
                        {
                            historicoCusto.ValorFreteCTE = itemNota.ValorFreteCTE / itemNota.QuantidadeLiquida;
                            decimal totalPisCofins = historicoCusto.ValorFreteCTE * (empresaDebitoCredito.AliquotaPis + empresaDebitoCredito.AliquotaCofins) / 100;
                            historicoCusto.ValorFreteCTE -= totalPisCofins;
                        }
                        else
                        {
                            historicoCusto.ValorFreteCTE = itemNota.ValorFreteCTE / itemNota.QuantidadeLiquida;
                        }
                        // CT-e ICMS is recorded only when the company deducts it; otherwise the
                        // field keeps its default.
                        if (DiminuirICMSCTECustoProduto)
                        {
                            historicoCusto.ValorICMSCTE = itemNota.ValorICMSCTE / itemNota.QuantidadeLiquida;
                        }

                        if (!NaoSomarIPICustoProduto)
                            historicoCusto.ValorIPI = itemNota.ValorIPI.GetValueOrDefault() / itemNota.QuantidadeLiquida;
                        else
                            historicoCusto.ValorIPI = 0;

                        historicoCusto.ValorDespesasAcessorias = itemNota.ValorDespesasAcessorias.GetValueOrDefault() / itemNota.QuantidadeLiquida;

                        // ST goes to the deduction field when the deduct option is on and the list
                        // is empty or the item NCM starts with a listed prefix (NCM 84713012
                        // matches "8471"). Otherwise it is added to cost unless the company says
                        // not to add it, in which case it is zero.
                        if (NaoSomarDiminuirICMSSTCustoProduto && (NCMsNaoSomarDiminuirICMSSTCustoProduto == null || NCMsNaoSomarDiminuirICMSSTCustoProduto.Count == 0 || NCMsNaoSomarDiminuirICMSSTCustoProduto.Any(ncm => itemNota.NCM != null && itemNota.NCM.StartsWith(ncm))))
                            historicoCusto.ValorSubstituicaoTributariaDiminuirCusto = itemNota.ValorSubstituicaoTributaria.GetValueOrDefault() / itemNota.QuantidadeLiquida;
                        else if (!NaoSomarICMSSTCustoProduto)
                            historicoCusto.ValorSubstituicaoTributaria = itemNota.ValorSubstituicaoTributaria.GetValueOrDefault() / itemNota.QuantidadeLiquida;
                        else
                            historicoCusto.ValorSubstituicaoTributaria = 0;

                        historicoCusto.ValorFCPST = itemNota.ValorFCPST.GetValueOrDefault() / itemNota.QuantidadeLiquida;

                        historicoCusto.ValorGuiaST = itemNota.ValorGuiaST.GetValueOrDefault() / itemNota.QuantidadeLiquida;

                        historicoCusto.ValorGuiaFCPST = itemNota.ValorGuiaFCPST.GetValueOrDefault() / itemNota.QuantidadeLiquida;

                        historicoCusto.ValorDiferencialAliquota = itemNota.ValorDiferencialAliquota.GetValueOrDefault() / itemNota.QuantidadeLiquida;
                        historicoCusto.ValorDesconto = itemNota.ValorDesconto.GetValueOrDefault() / itemNota.QuantidadeLiquida;
                        historicoCusto.ValorAbatimento = itemNota.ValorAbatimento.GetValueOrDefault() / itemNota.QuantidadeLiquida;

                        // Own ICMS is deducted only when the tax situation code, minus its first
                        // character, is not "60"; example: "060" gives "60", so ValorICM is 0.
                        if (diminuirICMSProprioNotaFiscalEntradaCustoProdutos && !itemNota.ST.Substring(1).Equals("60"))
                            historicoCusto.ValorICM = itemNota.ValorICM.GetValueOrDefault() / itemNota.QuantidadeLiquida;
                        else
                            historicoCusto.ValorICM = 0;

                        if (DiminuirPisCofinsNotaFiscalEntradaCustoProdutos)
                        {
                            historicoCusto.ValorPIS = itemNota.ValorPIS.GetValueOrDefault() / itemNota.QuantidadeLiquida;

                            //Casos de importacao altera a prioridade do COFINS Importacao
                            if (itemNota.ValorCOFINSImportacao.GetValueOrDefault() > 0)
                            {
                                historicoCusto.ValorCOFINS = 0;
                                historicoCusto.ValorCOFINSImportacao = itemNota.ValorCOFINSImportacao.GetValueOrDefault() / itemNota.QuantidadeLiquida;
                            }
                            else
                            {
                                historicoCusto.ValorCOFINS = itemNota.ValorCOFINS.GetValueOrDefault() / itemNota.QuantidadeLiquida;
                                historicoCusto.ValorCOFINSImportacao = 0;
                            }
                        }
                        else
                        {
                            historicoCusto.ValorPIS = 0;
                            historicoCusto.ValorCOFINS = 0;
                            historicoCusto.ValorCOFINSImportacao = 0;
                        }

                        historicoCusto.ValorDescontoProcessoImportacao = itemNota.ValorDescontoProcessoImportacao.GetValueOrDefault() / itemNota.QuantidadeLiquida;
                        historicoCusto.ValorII = itemNota.ValorII.GetValueOrDefault() / itemNota.QuantidadeLiquida;
                        historicoCusto.OutrosValoresAdicionais = itemNota.OutrosValoresAdicionais.GetValueOrDefault() / itemNota.QuantidadeLiquida;
                        historicoCusto.ValorSeguro = itemNota.ValorSeguro.GetValueOrDefault() / itemNota.QuantidadeLiquida;

                        // Withheld ST from the purchase is recorded only for natures that include
                        // it in cost.
                        if (item.NaturezaOperacaoConsiderarIcmsSTRetidoCusto == true)
                        {
                            historicoCusto.ValorICMSSTRetidoCompra = itemNota.ValorICMSSTRetidoCompra.GetValueOrDefault() / itemNota.QuantidadeLiquida;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Overwrites a snapshot row's cost and/or stock with the values of the row having the same
        /// Cod in kardex, but only when that row is flagged Processado. Otherwise the snapshot
        /// keeps the values it was copied with.
        /// </summary>
        private void AtualizaRegistroProcessado(ref MV_EstoqueKardex registroAnalisado, List<MV_EstoqueKardex> kardex, bool atualizaEstoque = false, bool atualizaCusto = false)
        {
            int cod = registroAnalisado.Cod;
            if (kardex.Where(x => x.Cod == cod && x.Processado).Count() > 0)
            {
                if (atualizaCusto)
                {
                    // The processed row exists because of the check above; null cost values become
                    // 0.
                    decimal custo = kardex.Where(x => x.Cod == cod).FirstOrDefault().Custo.GetValueOrDefault();
                    decimal custoMedio = kardex.Where(x => x.Cod == cod).FirstOrDefault().CustoMedio.GetValueOrDefault();

                    registroAnalisado.Custo = custo;
                    registroAnalisado.CustoMedio = custoMedio;
                }


                if (atualizaEstoque)
                {
                    decimal estoqueAtual = kardex.Where(x => x.Cod == cod).FirstOrDefault().EstoqueAtual.GetValueOrDefault();
                    registroAnalisado.EstoqueAtual = estoqueAtual;
                }
            }
        }

        /// <summary>
        /// Sums QuantidadeNota for the product over all rows of the note that kardex row codKardex
        /// belongs to. Example: the note's rows for the product carry 4 and 6, giving 10. A row
        /// without a positive note code returns 0.
        /// </summary>
        private decimal RetornaQuantidadeTotalProduto(int codKardex, int codProduto, List<MV_EstoqueKardex> kardexVirtual)
        {
            var kardex = kardexVirtual
                           .Where(k => k.Cod == codKardex && k.CodProdutos == codProduto)
                           .Select(k => new
                           {
                               k.CodNotas,
                               k.CodProducoesSementes
                           }).FirstOrDefault();
            decimal quantidadeDevolvida = 0;
            if (kardex.CodNotas > 0)
            {
                quantidadeDevolvida = kardexVirtual
                    .Where(k => k.CodNotas == kardex.CodNotas && k.CodProdutos == codProduto)
                    .Sum(k => k.QuantidadeNota).GetValueOrDefault();
            }

            return quantidadeDevolvida;
        }

        /// <summary>
        /// Computes EstoqueGeral, the running balance across all lots, for products that have at
        /// least one lot row. Each company, stock type and product group is walked in Cod order.
        /// Products without lots get no EstoqueGeral here.
        /// </summary>
        private void AjustaKardexTotalGeral(ref List<MV_EstoqueKardex> kardex)
        {
            List<int> produtosComLote = kardex.Where(x => !x.Lote.Equals("")).Select(x => x.CodProdutos).ToList();
            List<MV_EstoqueKardex> kardexProdutoLote = kardex.Where(k => produtosComLote.Contains(k.CodProdutos)).ToList();

            if (kardexProdutoLote != null && kardexProdutoLote.Count > 0)
            {
                List<int> empresas = kardexProdutoLote.Select(x => x.CodEmpresas).Distinct().ToList();
                List<byte?> tiposEstoque = kardexProdutoLote.Select(x => x.TipoEstoque).Distinct().ToList();
                List<int> produtosId = kardexProdutoLote.Select(x => x.CodProdutos).Distinct().ToList();


                foreach (var empresa in empresas)
                {
                    foreach (var tipoEstoque in tiposEstoque)
                    {
                        foreach (var produto in produtosId)
                        {
                            List<MV_EstoqueKardex> produtoKardex = kardexProdutoLote
                                .Where(x => x.CodEmpresas == empresa &&
                                            x.TipoEstoque == tipoEstoque &&
                                            x.CodProdutos == produto)
                                .OrderBy(x => x.CodProdutos)
                                .ThenBy(x => x.Cod).ToList()
                                ;

                            decimal estoqueAnterior = 0;
                            decimal quantidadeMovimentar = 0;
                            decimal estoqueAtual = 0;

                            // i remembers the previous product code and restarts at 0 for every
                            // product, so the first row of each group seeds EstoqueGeral with its
                            // own EstoqueAtual.
                            for (int i = 0, j = 0; j < produtoKardex.Count; j++)
                            {
                                MV_EstoqueKardex item = produtoKardex[j];
                                estoqueAnterior = 0;

                                if (item.CodProdutos != i)
                                {
                                    item.EstoqueGeral = item.EstoqueAtual.GetValueOrDefault();
                                    i = item.CodProdutos;
                                }
                                else
                                {
                                    i = item.CodProdutos;

                                    // Later rows start from the previous row's EstoqueGeral and
                                    // move it by QuantidadeNota: entries ("E") add, exits ("S")
                                    // subtract, and other situations besides "A" leave
                                    // EstoqueGeral unset.
                                    estoqueAtual = produtoKardex[j - 1].EstoqueGeral;
                                    quantidadeMovimentar = item.QuantidadeNota.GetValueOrDefault();

                                    // An adjustment has no direction, so it is inferred by
                                    // comparing the row's lot balance with the lot's previous
                                    // balance (or with the previous row when there is no lot).
                                    // Example: previous EstoqueGeral 27, lot balance 10 → 7,
                                    // quantity 3: 7 <= 10, so EstoqueGeral becomes 24.
                                    if (item.Situacao.Equals("A"))
                                    {
                                        if (!string.IsNullOrEmpty(item.Lote))
                                        {
                                            var estoqueAnteriorAcerto = produtoKardex
                                                                    .Where(x => x.Cod < item.Cod &&
                                                                            x.Lote.Equals(item.Lote) &&
                                                                            x.CodProdutos == item.CodProdutos &&
                                                                            x.CodEmpresas == item.CodEmpresas &&
                                                                            x.TipoEstoque == item.TipoEstoque
                                                           )
                                            .OrderByDescending(x => x.Cod).Select(x => new { x.EstoqueAtual }).FirstOrDefault();
                                            if (estoqueAnteriorAcerto != null)
                                                estoqueAnterior = estoqueAnteriorAcerto.EstoqueAtual.GetValueOrDefault();
                                        }
                                        else
                                        {
                                            estoqueAnterior = produtoKardex[j - 1].EstoqueAtual.GetValueOrDefault();
                                        }

                                        // When the previous balance is negative and the new one is
                                        // not above it, the quantity's sign is flipped before the
                                        // comparison below applies it.
                                        if (estoqueAnterior < 0 && item.EstoqueAtual.GetValueOrDefault() <= estoqueAnterior)
                                            quantidadeMovimentar *= -1;

                                        if (item.EstoqueAtual <= estoqueAnterior)
                                            item.EstoqueGeral = estoqueAtual - quantidadeMovimentar;
                                        else
                                            item.EstoqueGeral = estoqueAtual + quantidadeMovimentar;
                                    }
                                    else if (item.Situacao.Equals("E"))
                                    {
                                        item.EstoqueGeral = estoqueAtual + quantidadeMovimentar;
                                    }
                                    else if (item.Situacao.Equals("S"))
                                    {
                                        item.EstoqueGeral = estoqueAtual - quantidadeMovimentar;
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }


        /// <summary>
        /// Writes the recalculated cost back to note items for rows with a note whose nature does
        /// not update cost. Returns against an origin note are skipped. Only ValorCusto and
        /// ValorCustoMedio are flagged as modified because change detection is off; Reprocessar
        /// saves them right after.
        /// </summary>
        private void AtualizaValoresNotas(ref List<MV_EstoqueKardex> kardex)
        {
            foreach (var item in kardex)
            {
                if (item.CodNotas > 0 && item.NaturezaOperacaoAtualizaCusto == false)
                {
                    decimal custo = 0;
                    decimal custoMedio = 0;

                    // Each nature flag can zero a value. Example: with
                    // GravarCustoReposicaoCustoMedio on and NaoGravarCustosNF off, ValorCusto gets
                    // the row's Custo and ValorCustoMedio stays 0.
                    if (item.CodNotasOrigem.Int() <= 0 || item.NaturezaOperacaoDevolucaoNotaOrigem.Bool() == false)
                    {
                        if (!item.NaturezaOperacaoGravarCustoReposicaoCustoMedio.Bool())
                        {
                            if (!item.NaturezaOperacaoNaoGravarCustosNF.Bool())
                                custoMedio = item.CustoMedio.Decimal();
                        }
                        if (!item.NaturezaOperacaoNaoGravarCustosNF.Bool())
                            custo = item.Custo.Decimal();

                        // The left join matches items with no lot record to an empty lot, so a row
                        // with lot "" updates the note's items that have no lot.
                        var query = (from it in db.TAB_NotasItens
                                     join itl in db.TAB_NotasItensLote on new { nic = it.Cod } equals new { nic = itl.CodNotasItens } into ji
                                     from x in ji.DefaultIfEmpty()
                                     where it.CodNotas == item.CodNotas
                                        && it.CodProdutos == item.CodProdutos
                                        && (x == null ? "" : x.Lote).Equals(item.Lote)
                                     select it
                                    );

                        foreach (var itemNota in query)
                        {
                            itemNota.ValorCusto = custo;
                            itemNota.ValorCustoMedio = custoMedio;
                            db.Entry(itemNota).Property(x => x.ValorCusto).IsModified = true;
                            db.Entry(itemNota).Property(x => x.ValorCustoMedio).IsModified = true;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Rewrites each recalculated row through EstoqueKarkex.AtualizaKardex, copying the
        /// attached cost history when there is one. SaveChanges runs after every row; in
        /// Reprocessar all of this stays inside the open transaction.
        /// </summary>
        private void AtualizaValoresKardex(ref List<MV_EstoqueKardex> kardex)
        {
            EstoqueKarkex estoqueKarkex = new EstoqueKarkex(db);
            foreach (var item in kardex)
            {
                EstoqueKardexHistorico historico = null;

                if (item.EstoqueKardexHistoricoCusto != null)
                {
                    historico = new EstoqueKardexHistorico();

                    historico.ValorUnitario = item.EstoqueKardexHistoricoCusto.ValorUnitario;
                    historico.ValorFrete = item.EstoqueKardexHistoricoCusto.ValorFrete;
                    historico.ValorFreteCTE = item.EstoqueKardexHistoricoCusto.ValorFreteCTE;
                    historico.ValorICMSCTE = item.EstoqueKardexHistoricoCusto.ValorICMSCTE;
                    historico.ValorIPI = item.EstoqueKardexHistoricoCusto.ValorIPI;
                    historico.ValorDespesasAcessorias = item.EstoqueKardexHistoricoCusto.ValorDespesasAcessorias;
                    historico.ValorSubstituicaoTributaria = item.EstoqueKardexHistoricoCusto.ValorSubstituicaoTributaria;
                    historico.ValorSubstituicaoTributariaDiminuirCusto = item.EstoqueKardexHistoricoCusto.ValorSubstituicaoTributariaDiminuirCusto;
                    historico.ValorFCPST = item.EstoqueKardexHistoricoCusto.ValorFCPST;
                    historico.ValorGuiaST = item.EstoqueKardexHistoricoCusto.ValorGuiaST;
                    historico.ValorGuiaFCPST = item.EstoqueKardexHistoricoCusto.ValorGuiaFCPST;
                    historico.ValorDiferencialAliquota = item.EstoqueKardexHistoricoCusto.ValorDiferencialAliquota;
                    historico.ValorDesconto = item.EstoqueKardexHistoricoCusto.ValorDesconto;
                    historico.ValorAbatimento = item.EstoqueKardexHistoricoCusto.ValorAbatimento;
                    historico.ValorICM = item.EstoqueKardexHistoricoCusto.ValorICM;
                    historico.ValorPIS = item.EstoqueKardexHistoricoCusto.ValorPIS;
                    historico.ValorCOFINS = item.EstoqueKardexHistoricoCusto.ValorCOFINS;
                    historico.ValorCOFINSImportacao = item.EstoqueKardexHistoricoCusto.ValorCOFINSImportacao;
                    historico.ValorDescontoProcessoImportacao = item.EstoqueKardexHistoricoCusto.ValorDescontoProcessoImportacao;
                    historico.ValorII = item.EstoqueKardexHistoricoCusto.ValorII;
                    historico.OutrosValoresAdicionais = item.EstoqueKardexHistoricoCusto.OutrosValoresAdicionais;
                    historico.ValorSeguro = item.EstoqueKardexHistoricoCusto.ValorSeguro;
                    historico.ValorIcmsSTRetidoCompra = item.EstoqueKardexHistoricoCusto.ValorICMSSTRetidoCompra;
                    historico.ValorDevolvido = item.EstoqueKardexHistoricoCusto.ValorDevolvido;

                }

                // Situacao "S" maps to exit and "E" to entry; any other value is written as an
                // adjustment.
                TipoAcertoEstoque tipoMovimento = TipoAcertoEstoque.Acerto;
                if (item.Situacao.Equals("S"))
                    tipoMovimento = TipoAcertoEstoque.Saida;
                else if (item.Situacao.Equals("E"))
                    tipoMovimento = TipoAcertoEstoque.Entrada;

                // A missing stock type is sent as 1 and null numbers as 0; Data.Value throws
                // InvalidOperationException for a row without a date.
                estoqueKarkex.AtualizaKardex(item.CodEmpresas, item.TipoEstoque ?? (byte)1, item.CodProdutos, item.Lote
                                            , item.QuantidadeNota.GetValueOrDefault(), item.EstoqueAtual.GetValueOrDefault()
                                            , item.Custo.GetValueOrDefault(), item.CustoMedio.GetValueOrDefault(), item.Data.Value
                                            , item.CodClientes.GetValueOrDefault(), item.CodNotas.GetValueOrDefault(), item.NumeroNota
                                            , tipoMovimento, item.Motivo, false, item.CodPacking.GetValueOrDefault()
                                            , item.CodProducoesSementes.GetValueOrDefault(), item.CodProducoes.GetValueOrDefault()
                                            , item.CodProducoesCoprodutosSubprodutos.GetValueOrDefault(), item.CodProducao.GetValueOrDefault()
                                            , item.CodAgroAtividades.GetValueOrDefault(), item.DescarteProducaoSemente.GetValueOrDefault()
                                            , item.CustoBaseAVista.GetValueOrDefault(), historico);

                db.SaveChanges();
            }
        }

        /// <summary>
        /// Copies final balances to TAB_ProdutosEstoque. For each company, stock type, product and
        /// lot found in kardex, the row with the highest Cod supplies Custo, CustoMedio and
        /// EstoqueAtual for the newest matching stock row. Properties are only flagged here;
        /// Reprocessar's next SaveChanges writes them.
        /// </summary>
        private void AtualizaValoresEstoque(ref List<MV_EstoqueKardex> kardex)
        {
            var empresas = kardex.Select(x => x.CodEmpresas).Distinct().ToList();
            var tipoEstoques = kardex.Select(x => x.TipoEstoque).Distinct().ToList();
            var produtosId = kardex.Select(x => x.CodProdutos).Distinct().ToList();

            var gruposProduto = RetornaGrupoProdutos(produtosId);

            foreach (var empresa in empresas)
            {
                foreach (var tipoEstoque in tipoEstoques)
                {
                    foreach (var produto in produtosId)
                    {
                        // A product with no group yields 0 from FirstOrDefault, so it follows the
                        // CalculoCusto 0 branch below.
                        byte calculoCusto = gruposProduto.Where(x => x.CodProdutos == produto).Select(x => x.CalculoCusto).FirstOrDefault();

                        var lotes = kardex.Where(x => x.CodEmpresas == empresa && x.TipoEstoque == tipoEstoque && x.CodProdutos == produto).Select(y => y.Lote).Distinct().ToList();
                        foreach (var lote in lotes)
                        {
                            var item = kardex.Where(x => x.CodEmpresas == empresa
                                                         && x.TipoEstoque == tipoEstoque
                                                         && x.CodProdutos == produto
                                                         && x.Lote.Equals(lote)
                                )
                                .OrderByDescending(x => x.Cod)
                                .FirstOrDefault();

                            if (item != null)
                            {
                                TAB_ProdutosEstoque itemEstoque = db.TAB_ProdutosEstoque
                                    .Where(est => est.CodEmpresas == item.CodEmpresas
                                        && est.CodProdutos == item.CodProdutos
                                        && est.TipoEstoque == item.TipoEstoque
                                        && est.Lote.Equals(item.Lote)
                                    )
                                    .OrderByDescending(x => x.Cod).FirstOrDefault();

                                // A missing stock row is not created; the flag is raised and the
                                // other lots go on.
                                if (itemEstoque == null)
                                    OcorreuErroReprocessamentoProducoes = true;
                                else
                                {
                                    itemEstoque.Custo = item.Custo;
                                    itemEstoque.CustoMedio = item.CustoMedio;
                                    itemEstoque.EstoqueAtual = item.EstoqueAtual;

                                    db.Entry(itemEstoque).Property(x => x.Custo).IsModified = true;
                                    db.Entry(itemEstoque).Property(x => x.CustoMedio).IsModified = true;
                                    db.Entry(itemEstoque).Property(x => x.EstoqueAtual).IsModified = true;
                                }
                            }
                        }

                        // With CalculoCusto 0, the product's newest row across all lots sets Custo
                        // and CustoMedio on every lot stock row, but not EstoqueAtual. Example:
                        // lot A ends at Cod 90 and lot B at Cod 95, so Cod 95's cost goes to both.
                        if (calculoCusto == 0)
                        {
                            var item = kardex.Where(x => x.CodEmpresas == empresa
                                                         && x.TipoEstoque == tipoEstoque
                                                         && x.CodProdutos == produto
                                )
                                .OrderByDescending(x => x.Cod)
                                .FirstOrDefault();

                            // Combinations of company, type and product that have no rows in
                            // kardex are skipped.
                            if (item == null)
                                continue;

                            List<TAB_ProdutosEstoque> listaEstoques = db.TAB_ProdutosEstoque
                                                    .Where(est => est.CodEmpresas == item.CodEmpresas
                                                        && est.CodProdutos == item.CodProdutos
                                                        && est.TipoEstoque == item.TipoEstoque
                                                        && est.Lote != ""
                                                    )
                                                    .ToList();


                            foreach (var itemEstoque in listaEstoques)
                            {
                                TAB_ProdutosEstoque itemUpdated = db.TAB_ProdutosEstoque.Where(est => est.Cod == itemEstoque.Cod).FirstOrDefault();
                                itemUpdated.Custo = item.Custo;
                                itemUpdated.CustoMedio = item.CustoMedio;

                                db.Entry(itemUpdated).Property(x => x.Custo).IsModified = true;
                                db.Entry(itemUpdated).Property(x => x.CustoMedio).IsModified = true;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Groups rows by company, stock type, product and lot, and keeps only the groups whose
        /// newest row (highest Cod) has a recalculated EstoqueAtual different from EstoqueOriginal.
        /// Example: recalculated 12 against stored 15 is listed; equal values are not. A missing
        /// stock type is reported as 1.
        /// </summary>
        private List<MV_EstoqueKardexDivergente> CarregaKardexDivergente(ref List<MV_EstoqueKardex> kardex)
        {
            List<MV_EstoqueKardexDivergente> kardexDivergente = kardex.GroupBy(k => new { k.CodEmpresas, k.TipoEstoque, k.CodProdutos, k.Lote })
                .Select(g => new MV_EstoqueKardexDivergente
                {
                    CodEmpresas = g.First().CodEmpresas,
                    TipoEstoque = g.First().TipoEstoque ?? 1,
                    CodProdutos = g.First().CodProdutos,
                    Lote = g.First().Lote,
                    EstoqueRecalculado = g.OrderByDescending(x => x.Cod).First().EstoqueAtual.GetValueOrDefault(),
                    EstoqueAtual = g.OrderByDescending(x => x.Cod).First().EstoqueOriginal.GetValueOrDefault()
                }).ToList()
                .Where(x => x.EstoqueAtual != x.EstoqueRecalculado)
                .ToList();

            return kardexDivergente;
        }

        /// <summary>
        /// Inner join, so only products linked to a group are returned; a null CalculoCusto becomes
        /// 0, and the product list becomes a Contains filter in SQL.
        /// </summary>
        private List<MV_ProdutoGrupo> RetornaGrupoProdutos(List<int> produtos)
        {

            var query = from g in db.TAB_ProdutosGrupos
                        join p in db.TAB_Produtos on (int?)g.Cod equals p.CodProdutosGrupos
                        where produtos.Contains(p.Cod)
                        select new MV_ProdutoGrupo
                        {
                            CodProdutos = p.Cod,
                            CalculoCusto = (byte)(g.CalculoCusto ?? 0)
                        };
            return query.ToList();
        }
    }
}
