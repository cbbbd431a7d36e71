/*
 * Computes the taxes for the items of a sales order and writes the results onto the order-item
 * entities tracked by the shared context. The constructor fixes the company, client, client
 * registration, operation nature and global discount, surcharge and freight. CalcularImpostos(int,
 * List) loads the order's stored items, appends them to any items the caller passed, and hands the
 * list to CalcularImpostos(List). That overload wraps the list in a Venda, gets per-item results
 * from CalculoImpostos, and passes them to GravaImpostos, which sets and flags only the tax
 * columns; nothing here calls SaveChanges.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos
{
    public class CalculoImpostosPedido
    {
        /// <summary>
        /// Context codes set once by the constructor and copied into every Venda built by
        /// CalcularImpostos(List).
        /// </summary>
        private int CodEmpresas;
        private int CodClientes;
        private int CodClientesInscricoes;
        private int CodNaturezaOperacao;
        private decimal valorDescontoGlobal;
        private decimal valorAcrescimoGlobal;
        private decimal valorFreteGlobal;
        /// <summary>
        /// Shared context used both to query items and to attach and flag order-item entries.
        /// </summary>
        private global::Jalritor.ERP.Dominio.Repositorio.DataBaseEntities db;

        public CalculoImpostosPedido(global::Jalritor.ERP.Dominio.Repositorio.DataBaseEntities db, int codEmpresas, int codClientes, int codClientesInscricoes, int codNaturezaOperacao, decimal valorDesconto, decimal valorAcrescimo, decimal valorFrete)
        {
            this.db = db;
            CodEmpresas = codEmpresas;
            CodClientes = codClientes;
            CodClientesInscricoes = codClientesInscricoes;
            CodNaturezaOperacao = codNaturezaOperacao;
            valorDescontoGlobal = valorDesconto;
            valorAcrescimoGlobal = valorAcrescimo;
            valorFreteGlobal = valorFrete;
        }

        public void CalcularImpostos(int codPedidos, List<ItemVenda> itensVenda = null)
        {
            // Change detection stays off while items are queried and entries are flagged, and it
            // is switched back on at the end, also when the calculation throws.
            db.Configuration.AutoDetectChangesEnabled = false;
            try
            {
                // If the client, company or operation-nature code is zero or negative, nothing is
                // loaded, calculated or written.
                if (CodClientes > 0 && CodEmpresas > 0 && CodNaturezaOperacao > 0)
                {

                    // A null list becomes an empty one so that Count and AddRange below work; a
                    // list passed by the caller is extended in place.
                    if (itensVenda == null)
                        itensVenda = new List<ItemVenda>();

                    // The predicate starts as always-true so the And clauses below can be chained,
                    // and AsExpandable lets LinqKit expand it inside the database query.
                    var condicaoItensVenda = LinqKit.PredicateBuilder.True<ItemVenda>();

                    // Inner joins drop any item whose product or product group has no match.
                    // Servico is true for group family "S" or "09", Lote takes the item's first
                    // lot or "" when it has none, and CodEmpresa is always 0.
                    var consultaItensVenda =
                    from it in db.TAB_PedidosItens
                    join prod in db.TAB_Produtos
                        on it.CodProdutos equals prod.Cod
                    join grup in db.TAB_ProdutosGrupos
                        on prod.CodProdutosGrupos equals grup.Cod
                    select new ItemVenda()
                    {
                        CodChave = it.Cod,
                        CodVenda = it.CodPedidos ?? 0,
                        CodUsuarios = it.CodUsuarios,
                        CodProduto = it.CodProdutos ?? 0,
                        Servico = grup.Familia.Equals("S") || grup.Familia.Equals("09"),
                        Lote = db.TAB_PedidosItensLote.Where(lt => lt.CodPedidosItens == it.Cod).Select(lt => lt.Lote).FirstOrDefault() ?? "",
                        QuantidadeLiquida = it.Quantidade ?? 0,
                        ValorUnitario = it.ValorUnidade ?? 0,
                        ValorDescontoUnitario = it.ValorDescontoUnitario ?? 0,
                        PercentualDesconto = it.PercentualDesconto ?? 0,
                        CodEmpresa = 0,
                        PercentualDescontoRegraPromocao = (it.PercentualDescontoRegraPromocao ?? 0),
                        ValorDescontoUnitarioRegraPromocao = (it.ValorDescontoUnitarioRegraPromocao ?? 0),
                        CustoReposicao = (prod.CustoCotacaoLiquido ?? 0),
                    };

                    // A positive order code selects that order's items. Otherwise, items with no
                    // order yet (a null CodPedidos maps to 0) that belong to the session user are
                    // selected.
                    if (codPedidos > 0)
                    {
                        condicaoItensVenda = condicaoItensVenda.And(x => x.CodVenda == codPedidos);
                    }
                    else
                    {
                        condicaoItensVenda = condicaoItensVenda.And(x => x.CodVenda == 0 && x.CodUsuarios == db.SessionUser.Cod);
                    }

                    // Stored rows whose key is already in the list are excluded, so items passed
                    // by the caller take precedence and none is counted twice. For example, if the
                    // caller passes items 5 and 7 and the order holds 5, 7 and 9, only 9 is loaded
                    // and the list becomes 5, 7, 9.
                    if (itensVenda.Count() > 0)
                    {
                        var codChaveItensVenda = itensVenda.Select(x => x.CodChave).ToList();
                        condicaoItensVenda = condicaoItensVenda.And(x => codChaveItensVenda.Contains(x.CodChave) == false);
                    }

                    itensVenda.AddRange(
                        consultaItensVenda.AsExpandable().Where(condicaoItensVenda).ToList()
                    );

                    CalcularImpostos(itensVenda);
                }
            }
            finally
            {
                // Change detection is set to true here rather than back to whatever value it held
                // before the call.
                db.Configuration.AutoDetectChangesEnabled = true;
            }
        }

        /// <summary>
        /// Método que calcula os impostos das Vendas do ERP.
        /// </summary>
        public void CalcularImpostos(List<ItemVenda> itensVenda)
        {
            // The Venda takes the list by reference, together with the values fixed by the
            // constructor.
            var venda = new Venda()
            {
                CodClientes = CodClientes,
                CodClientesInscricoes = CodClientesInscricoes,
                CodEmpresas = CodEmpresas,
                CodNaturezaOperacao = CodNaturezaOperacao,
                ItensVenda = itensVenda,
                valorAcrescimoGlobal = valorAcrescimoGlobal,
                valorDescontoGlobal = valorDescontoGlobal,
                valorFreteGlobal = valorFreteGlobal,
            };

            // GravaImpostos casts each result to Jalritor.Impostos.Impostos.ItemVenda to read its
            // key, so a result of any other type makes the cast throw.
            List<Jalritor.Impostos.Impostos.ProdutoImposto> impostos = new CalculoImpostos(db).CalcularImpostos(venda);
            GravaImpostos(impostos);
        }

        /// <summary>
        /// Método de gravação dos impostos dos itens de uma Venda(Orçamento,NFC,NFE etc)
        /// </summary>
        private void GravaImpostos(List<Jalritor.Impostos.Impostos.ProdutoImposto> impostos)
        {
            foreach (var item in impostos)
            {
                // Only entities already in the context's Local cache are searched, so this lookup
                // sends no query to the database.
                var venda = db.TAB_PedidosItens.Local.Where(it => it.Cod == ((global::Jalritor.Impostos.Impostos.ItemVenda)item).CodChave).FirstOrDefault();

                global::System.Data.Entity.Infrastructure.DbEntityEntry<global::Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_PedidosItens> entry = null;
                // An item that is not tracked gets a stub holding only its key, attached as
                // Unchanged. The update then touches only the columns flagged below, and no other
                // column is read or overwritten.
                if (venda == null)
                {
                    venda = new Repositorio.ModelERP.TAB_PedidosItens();
                    venda.Cod = ((global::Jalritor.Impostos.Impostos.ItemVenda)item).CodChave;
                    entry = db.Entry<global::Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_PedidosItens>(venda);
                    entry.State = System.Data.Entity.EntityState.Unchanged;
                }
                else
                    entry = db.Entry<global::Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_PedidosItens>(venda);

                // Each of the 21 columns assigned below is flagged explicitly, so it is marked for
                // writing even though change detection may be off. Flagging also covers a new
                // value that happens to equal the stub's default.
                entry.Property(x => x.AliquotaICMS).IsModified = true;
                entry.Property(x => x.ValorBaseCalculoICMS).IsModified = true;
                entry.Property(x => x.ValorICMS).IsModified = true;
                entry.Property(x => x.AliquotaICMSST).IsModified = true;
                entry.Property(x => x.ValorBaseCalculoICMST).IsModified = true;
                entry.Property(x => x.ValorICMSST).IsModified = true;
                entry.Property(x => x.AliquotaICMSFCPST).IsModified = true;
                entry.Property(x => x.ValorBaseCalculoICMSFCPST).IsModified = true;
                entry.Property(x => x.ValorICMSFCPST).IsModified = true;
                entry.Property(x => x.MVA).IsModified = true;
                entry.Property(x => x.CFOP).IsModified = true;
                entry.Property(x => x.CSOSN).IsModified = true;
                entry.Property(x => x.AliquotaIPI).IsModified = true;
                entry.Property(x => x.ValorBaseCalculoIPI).IsModified = true;
                entry.Property(x => x.ValorIPI).IsModified = true;
                entry.Property(x => x.ValorDifal).IsModified = true;
                entry.Property(x => x.CodRegrasICMS).IsModified = true;
                entry.Property(x => x.AliquotaICMSDiferido).IsModified = true;
                entry.Property(x => x.ValorICMSDesonerado).IsModified = true;
                entry.Property(x => x.ValorAbatimento).IsModified = true;
                entry.Property(x => x.BaseCalculoICMSDesonerado).IsModified = true;

                // The target names differ from the source in places, for example BaseCalculoICMS
                // goes to ValorBaseCalculoICMS and BaseCalculoICMSST goes to
                // ValorBaseCalculoICMST.
                venda.AliquotaICMS = item.AliquotaICMS;
                venda.ValorBaseCalculoICMS = item.BaseCalculoICMS;
                venda.ValorICMS = item.ValorICMS;
                venda.ValorICMSDesonerado = item.ValorICMSDesonerado;
                venda.ValorAbatimento = item.ValorAbatimento;
                venda.BaseCalculoICMSDesonerado = item.BaseCalculoICMSDesonerado;
                venda.AliquotaICMSST = item.AliquotaICMSST;
                venda.ValorBaseCalculoICMST = item.BaseCalculoICMSST;
                venda.ValorICMSST = item.ValorICMSST;
                venda.AliquotaICMSFCPST = item.AliquotaICMSFCPST;
                venda.ValorBaseCalculoICMSFCPST = item.BaseCalculoICMSFCPST;
                venda.ValorICMSFCPST = item.ValorICMSFCPST;
                venda.MVA = item.MVA;
                venda.CFOP = item.CFOP;
                venda.CSOSN = item.CSOSN;
                venda.AliquotaIPI = item.AliquotaIPI;
                venda.ValorBaseCalculoIPI = item.BaseCalculoIPI;
                venda.ValorIPI = item.ValorIPI;
                venda.ValorDifal = item.ValorDifal;
                // The rule code exists only on the cast item type, so it is read as
                // CodRegraICMSInformada through the same cast used for the key.
                venda.CodRegrasICMS = ((global::Jalritor.Impostos.Impostos.ItemVenda)item).CodRegraICMSInformada;
                venda.AliquotaICMSDiferido = item.AliquotaICMSDiferido;
            }
        }
    }
}
