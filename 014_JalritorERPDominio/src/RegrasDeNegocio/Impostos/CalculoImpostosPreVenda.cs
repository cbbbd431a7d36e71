/*
 * Computes taxes for the items of a pre-sale and stages the results on the pre-sale item rows.
 * CalcularImpostos loads the items from the database, merges them with any items the caller passes
 * in, and wraps them in a Venda built from the customer, company, operation nature, discount and
 * freight given to the constructor. It hands that Venda to CalculoImpostos, then passes the
 * returned per-item taxes to GravaImpostos. GravaImpostos marks only the tax columns of each item
 * as modified on the shared context. SaveChanges is not called here, so persisting the changes is
 * left to whoever owns the context.
 */
using Evvavex.Util;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Impostos.Impostos;
using System;
using System.Collections.Generic;
using System.Data.Entity.Infrastructure;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos
{
    /// <summary>
    /// Each instance is bound to one context and one set of header values, and these are reused on
    /// every call to CalcularImpostos.
    /// </summary>
    public class CalculoImpostosPreVenda
    {
        private int CodEmpresas;
        private int CodClientes;
        private int CodClientesInscricoes;
        private int CodNaturezaOperacao;
        private decimal valorDescontoGlobal;
        private decimal valorFreteGlobal;
        private DataBaseEntities db;

        public CalculoImpostosPreVenda(DataBaseEntities db, int codEmpresas, int codClientes, int codClientesInscricoes, int codNaturezaOperacao, decimal valorDesconto, decimal valorFrete)
        {
            this.db = db;
            this.CodEmpresas = codEmpresas;
            this.CodClientes = codClientes;
            this.CodClientesInscricoes = codClientesInscricoes;
            this.CodNaturezaOperacao = codNaturezaOperacao;
            this.valorDescontoGlobal = valorDesconto;
            this.valorFreteGlobal = valorFrete;
        }

        public void CalcularImpostos(int codPreVenda, List<Entidades.ItemVenda> itensVenda = null)
        {
            // Automatic change detection is switched off for the query and the entry edits; the
            // finally block switches it back on after an early return or an exception.
            db.Configuration.AutoDetectChangesEnabled = false;
            try
            {
                // All three codes must be positive. For example, CodClientes 5 with CodEmpresas 0
                // returns without calculating or touching any item.
                if (!(this.CodClientes > 0 && this.CodEmpresas > 0) || !(this.CodNaturezaOperacao > 0))
                    return;

                if (itensVenda == null)
                    itensVenda = new List<Entidades.ItemVenda>();

                // This flag decides whether items are priced from the gross price with separate
                // discount and surcharge, or from the line total alone.
                var faturarPeloValorBruto = ConversorHelper.Bool(db.ConfPreVenda.FaturarPeloValorBruto);

                var _wherePredicate = PredicateBuilder.True<Entidades.ItemVenda>();

                // This only composes the query; it runs when ToList is called below. Servico is
                // true when the product group family is "S" or "09", and Lote takes the item's
                // first lot row, or an empty string if there is none.
                var _sql = (from it in db.TAB_PreVendaItens
                            join prod in db.TAB_Produtos on it.CodProdutos equals prod.Cod
                            join grup in db.TAB_ProdutosGrupos on prod.CodProdutosGrupos equals grup.Cod
                            select new Entidades.ItemVenda
                            {
                                // CodChave carries the item key, which GravaImpostos later uses to
                                // match results to rows. When the flag is off, ValorUnitario is
                                // Total divided by Quantidade, so Total 90 with Quantidade 3 gives
                                // 30, and a zero quantity gives 0 instead of dividing. In that
                                // mode the discount and surcharge fields are zeroed. When the flag
                                // is on, ValorAcrescimoUnitario holds AcrescimoValor multiplied by
                                // Quantidade, and it becomes 0 if either of them is null.
                                CodChave = it.Cod,
                                CodEmpresa = it.CodEmpresas ?? 0,
                                CodVenda = it.CodPreVenda ?? 0,
                                CodUsuarios = it.CodUsuarios,
                                CodProduto = it.CodProdutos ?? 0,
                                Servico = grup.Familia.Equals("S") || grup.Familia.Equals("09"),
                                Lote = (from lt in db.TAB_PreVendaItensLote
                                        where lt.CodPreVendaItens == it.Cod
                                        select lt.Lote).FirstOrDefault() ?? "",
                                QuantidadeLiquida = it.Quantidade ?? 0,
                                ValorUnitario = (faturarPeloValorBruto == true ? (it.Preco ?? 0) : (((it.Quantidade ?? 0) == 0 ? 0 : ((it.Total ?? 0) / (it.Quantidade ?? 0))))),
                                ValorDescontoUnitario = (faturarPeloValorBruto == true ? (it.DescontoValor ?? 0) : 0),
                                PercentualDesconto = (faturarPeloValorBruto == true ? (it.DescontoPercentual ?? 0) : 0),
                                ValorAcrescimoUnitario = (faturarPeloValorBruto == true ? ((it.AcrescimoValor * it.Quantidade) ?? 0) : 0),
                                ValorDescontoUnitarioRegraPromocao = it.ValorDescontoUnitarioRegraPromocao ?? 0,
                                PercentualDescontoRegraPromocao = it.PercentualDescontoRegraPromocao ?? 0,
                                CustoReposicao = prod.CustoCotacaoLiquido ?? 0,
                            });

                // With no pre-sale code, the query takes items whose pre-sale is 0 or null and
                // that belong to the session user.
                if (codPreVenda > 0)
                    _wherePredicate = _wherePredicate.And(x => x.CodVenda == codPreVenda);
                else
                    _wherePredicate = _wherePredicate.And(x => x.CodVenda == 0 && x.CodUsuarios == db.SessionUser.Cod);

                // Database rows whose key matches an item the caller supplied are left out, so the
                // caller's version is used and no item appears twice.
                if (itensVenda.Count > 0)
                {
                    var codChaveItensVenda = itensVenda.Select(x => x.CodChave).ToList();

                    _wherePredicate = _wherePredicate.And(x => codChaveItensVenda.Contains(x.CodChave) == false);
                }

                // AsExpandable lets LinqKit inline the combined predicate into the Entity
                // Framework query. The results are appended to the caller's own list.
                itensVenda.AddRange(_sql.AsExpandable().Where(_wherePredicate).ToList());

                Entidades.Venda venda = new Entidades.Venda()
                {
                    CodClientes = this.CodClientes,
                    CodClientesInscricoes = this.CodClientesInscricoes,
                    CodEmpresas = this.CodEmpresas,
                    CodNaturezaOperacao = this.CodNaturezaOperacao,
                    ItensVenda = itensVenda,
                    valorAcrescimoGlobal = 0,
                    valorDescontoGlobal = valorDescontoGlobal,
                    valorFreteGlobal = valorFreteGlobal
                };

                // The tax calculation runs only when at least one item was found or supplied.
                if (venda.ItensVenda.Count > 0)
                    this.GravaImpostos(new CalculoImpostos(db).CalcularImpostos(venda));
            }
            finally
            {
                db.Configuration.AutoDetectChangesEnabled = true;
            }
        }

        private void GravaImpostos(List<Jalritor.Impostos.Impostos.ProdutoImposto> impostos)
        {
            TAB_PreVendaItens _item;

            foreach (var item in impostos)
            {
                // Local searches only entities this context already tracks and does not query the
                // database.
                _item = db.TAB_PreVendaItens.Local.FirstOrDefault(it => it.Cod == item.CodChave);

                DbEntityEntry<TAB_PreVendaItens> entryItem;

                if (_item == null)
                {
                    // An untracked item is attached as a stub that holds only its key and is
                    // marked Unchanged. The save then updates just the flagged columns of that row
                    // without loading it first.
                    _item = new TAB_PreVendaItens { Cod = item.CodChave };
                    entryItem = db.Entry(_item);
                    entryItem.State = System.Data.Entity.EntityState.Unchanged;
                }
                else
                    entryItem = db.Entry(_item);

                // The flags are set by hand because change detection is off. Each flagged column
                // is written on save even if its value did not change.
                entryItem.Property(x => x.AliquotaICMS).IsModified = true;
                entryItem.Property(x => x.ValorBaseCalculoICMS).IsModified = true;
                entryItem.Property(x => x.ValorICMS).IsModified = true;
                entryItem.Property(x => x.AliquotaICMSST).IsModified = true;
                entryItem.Property(x => x.ValorBaseCalculoICMST).IsModified = true;
                entryItem.Property(x => x.ValorICMSST).IsModified = true;
                entryItem.Property(x => x.AliquotaICMSFCPST).IsModified = true;
                entryItem.Property(x => x.ValorBaseCalculoICMSFCPST).IsModified = true;
                entryItem.Property(x => x.ValorICMSFCPST).IsModified = true;
                entryItem.Property(x => x.MVA).IsModified = true;
                entryItem.Property(x => x.CST).IsModified = true;
                entryItem.Property(x => x.CFOP).IsModified = true;
                entryItem.Property(x => x.CSOSN).IsModified = true;
                entryItem.Property(x => x.AliquotaIPI).IsModified = true;
                entryItem.Property(x => x.ValorBaseCalculoIPI).IsModified = true;
                entryItem.Property(x => x.ValorIPI).IsModified = true;
                entryItem.Property(x => x.ValorDifal).IsModified = true;
                entryItem.Property(x => x.CodRegrasICMS).IsModified = true;
                entryItem.Property(x => x.AliquotaICMSDiferido).IsModified = true;

                // The result field names differ from the column names, for example BaseCalculoICMS
                // goes to ValorBaseCalculoICMS and CodRegraICMSInformada goes to CodRegrasICMS.
                _item.AliquotaICMS = item.AliquotaICMS;
                _item.ValorBaseCalculoICMS = item.BaseCalculoICMS;
                _item.ValorICMS = item.ValorICMS;
                _item.AliquotaICMSST = item.AliquotaICMSST;
                _item.ValorBaseCalculoICMST = item.BaseCalculoICMSST;
                _item.ValorICMSST = item.ValorICMSST;
                _item.AliquotaICMSFCPST = item.AliquotaICMSFCPST;
                _item.ValorBaseCalculoICMSFCPST = item.BaseCalculoICMSFCPST;
                _item.ValorICMSFCPST = item.ValorICMSFCPST;
                _item.MVA = item.MVA;
                _item.CST = item.CST;
                _item.CFOP = item.CFOP;
                _item.CSOSN = item.CSOSN;
                _item.AliquotaIPI = item.AliquotaIPI;
                _item.ValorBaseCalculoIPI = item.BaseCalculoIPI;
                _item.ValorIPI = item.ValorIPI;
                _item.ValorDifal = item.ValorDifal;
                _item.CodRegrasICMS = item.CodRegraICMSInformada;
                _item.AliquotaICMSDiferido = item.AliquotaICMSDiferido;
            }
        }
    }
}
