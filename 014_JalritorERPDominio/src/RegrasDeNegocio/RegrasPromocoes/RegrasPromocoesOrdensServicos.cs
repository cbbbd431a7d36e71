/*
 * Applies promotion rules from the Evvavex engine to the products of a service order, or to the
 * session user's loose items when no order code is given, and writes the promotion codes,
 * discounts and totals back onto the item rows. AplicarRegras collects the items, loads candidate
 * rules through RegrasPromocoesHelpers and hooks two engine callbacks that look up sold quantities
 * and product groups. It then gets the engine's results and hands them to GravaRegrasPromocoes,
 * which updates each row through GravaRegraItem. Every method shares one DataBaseEntities context.
 * RemoveRegrasPromocoes saves and then reapplies the rules, while the last two methods only read.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.OrdensServicosNew.Interacoes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.OrdensServicosNew.Interacoes.Entidades;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using Evvavex.RegrasPromocoes;
using Evvavex.RegrasPromocoes.Entidades;
using static Evvavex.RegrasPromocoes.Util.Enumerados;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPromocoes
{
    public class RegrasPromocoesOrdensServicos
    {
        /// <summary>
        /// Shared context: entities are attached, changed and saved through it, so its tracked
        /// Local set decides how GravaRegraItem finds rows.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// When false, GravaRegrasPromocoes leaves changes pending and the caller must call
        /// SaveChanges on the same context.
        /// </summary>
        private bool _persisteEntidade;

        public RegrasPromocoesOrdensServicos(DataBaseEntities db, bool persisteEntidade = false)
        {
            _db = db;
            _persisteEntidade = persisteEntidade;
        }

        /// <summary>
        /// codOrdensServicos 0 selects the session user's items instead of an order; itemVenda,
        /// when given, is evaluated in place of the stored row with the same key. Any failure
        /// surfaces as RegraDeNegocioException.
        /// </summary>
        public void AplicarRegras(ValidarQuantidadeItens validarQuantidadeItens, int codEmpresas, DateTime dataVencimentoPrazoMaximo, int codOrdensServicos = 0,
            Itens itemVenda = null)
        {
            try
            {
                var regrasPromocoes = new Evvavex.RegrasPromocoes.RegrasPromocoes();
                // Handlers are attached before RetornaRegrasPromocoes is called, so the engine can
                // query sold quantities and product groups through this context.
                regrasPromocoes.BuscaQuantidadeVendida += BuscaQuantidadeVendida;
                regrasPromocoes.BuscaProdutosGrupos += BuscaProdutosGrupos;

                var itensVenda = RetornaProdutosOrdemServico(codOrdensServicos, itemVenda);
                var codProdutos = itensVenda.Select(x => x.CodProdutos).ToList();
                // Candidate rules are limited to the products present in the list and to the given
                // company.
                var regras = new RegrasPromocoesHelpers(_db).RetornaRegras(codProdutos, codEmpresas);
                var regrasRetorno = regrasPromocoes.RetornaRegrasPromocoes(itensVenda, regras, dataVencimentoPrazoMaximo, validarQuantidadeItens);

                // Rows are written before the missing-balance check, so they stay updated (and are
                // already saved when _persisteEntidade is true) even if the exception below is
                // thrown.
                GravaRegrasPromocoes(regrasRetorno, itensVenda, validarQuantidadeItens);

                var regrasRetornoSemSaldo = regrasRetorno.Where(x => x.MensagemItemSemSaldo != "").ToList();
                if (regrasRetornoSemSaldo.Count > 0)
                {
                    var erro = string.Join("</br>", regrasRetornoSemSaldo.Select(x => x.MensagemItemSemSaldo).ToList());
                    erro += "<br><br><strong>Promoção não aplicada, altere a quantidade caso desejar aplicar a promoção.</strong>";
                    // Message layout: the joined messages, the closing notice, then '#' and the
                    // missing-balance rule code of the first such result only.
                    erro = string.Format("{0}#{1}", erro, regrasRetornoSemSaldo[0].CodRegrasPromocoesItemSemSaldo.ToString());
                    throw new RegraDeNegocioException(erro);
                }
            }
            catch (Exception ex)
            {
                // Also catches the exception thrown above, so that one reaches the caller wrapped
                // once more, with the same message and the original as InnerException.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// Engine callback that fills the quantity already sold under the rule, passing empty lists
        /// for the two middle filters.
        /// </summary>
        private void BuscaQuantidadeVendida(object sender, Evvavex.RegrasPromocoes.Util.BuscaQuantidadeVendidaEventArgs e)
        {
            e.QuantidadeVendida = new RegrasPromocoesHelpers(_db).RetornaQuantidadeItensVendidos(e.CodRegrasPromocoes, new List<int>(), new List<int>(), e.CodItensVenda);
        }

        private void BuscaProdutosGrupos(object sender, Evvavex.RegrasPromocoes.Util.BuscaProdutosGruposEventArgs e)
        {
            e.ProdutosGrupos = new RegrasPromocoesHelpers(_db).RetornaGruposProdutos();
        }

        /// <summary>
        /// Builds the engine input: the optional edited item first, then the stored rows that match
        /// the order or user filter.
        /// </summary>
        private List<Itens> RetornaProdutosOrdemServico(int codOrdensServicos, Itens itemVenda = null)
        {
            var list = new List<Itens>();
            var chaveRegistro = 0;

            if(itemVenda != null)
            {
                // A new Itens is built from the caller's item, so the caller's object is not the
                // one placed in the engine's input list.
                list.Add(new Itens {
                    ChaveRegistro = itemVenda.ChaveRegistro,
                    CodProdutos = itemVenda.CodProdutos,
                    CodProdutosGrupos = itemVenda.CodProdutosGrupos,
                    DescricaoProduto = itemVenda.DescricaoProduto,
                    Quantidade = itemVenda.Quantidade,
                    ValorUnitario = itemVenda.ValorUnitario,
                    CodRegrasPromocoes = itemVenda.CodRegrasPromocoes,
                    CodRegrasPromocoesItemSemSaldo = itemVenda.CodRegrasPromocoesItemSemSaldo,
                    PercentualDesconto = itemVenda.PercentualDesconto,
                    ValorDescontoUnitario = itemVenda.ValorDescontoUnitario,
                    CodProdutosMarcas = itemVenda.CodProdutosMarcas,
                    CodProdutosPrecosTipos = itemVenda.CodProdutosPrecosTipos
                });
                // Remembering the key keeps the stored row from being added twice. Example:
                // editing row 57 to quantity 3 puts the in-memory version in the list and skips
                // database row 57. A key of 0 excludes nothing.
                chaveRegistro = itemVenda.ChaveRegistro;
            }

            // Rows flagged NaoValidarRegraPromocao (null counts as false) are left out.
            // RemoveRegrasPromocoes sets this flag, so removed promotions are not reapplied.
            list.AddRange((from it in _db.TAB_OrdensServicosNewProdutos
                          join prod in _db.TAB_Produtos on it.CodProdutos equals prod.Cod
                          where (codOrdensServicos > 0 ? it.CodOrdensServicosNew == codOrdensServicos : it.CodUsuarios == _db.SessionUser.Cod) &&
                                (it.NaoValidarRegraPromocao ?? false) == false
                                && (chaveRegistro > 0 ? it.Cod != chaveRegistro : true)
                          select new Itens
                          {
                              // Null numeric columns become 0. ValorDescontoUnitario is always 0
                              // for stored rows, while the copied edited item keeps its own value.
                              ChaveRegistro = it.Cod,
                              CodProdutos = it.CodProdutos ?? 0,
                              CodProdutosGrupos = prod.CodProdutosGrupos ?? 0,
                              DescricaoProduto = prod.Descricao,
                              Quantidade = it.Quantidade ?? 0,
                              ValorUnitario = it.ValorUnidade,
                              CodRegrasPromocoes = it.CodRegrasPromocoes,
                              CodRegrasPromocoesItemSemSaldo = it.CodRegrasPromocoesItemSemSaldo,
                              PercentualDesconto = it.PercentualDesconto,
                              ValorDescontoUnitario = 0,
                              CodProdutosMarcas = prod.CodProdutosMarcas ?? 0,
                              CodProdutosPrecosTipos = it.CodProdutosPrecosTipos ?? 0
                          }).ToList());

            return list;
        }

        /// <summary>
        /// Decides which rows to write: in validate mode with no results, only rows already marked
        /// without balance; otherwise every item, using its results or a reset.
        /// </summary>
        private void GravaRegrasPromocoes(List<RegrasRetorno> regrasRetorno, List<Itens> itensVenda, ValidarQuantidadeItens validarQuantidadeItens)
        {
            // In this branch the missing-balance rule code, quantity and prices are copied, and
            // the promotion discount fields stay as a new RegrasRetorno holds them. Control then
            // falls through to the save step.
            if (validarQuantidadeItens == ValidarQuantidadeItens.Validar && regrasRetorno.Count == 0)
            {
                var itensPromocaoSemSaldo = itensVenda.Where(x => x.CodRegrasPromocoesItemSemSaldo > 0).ToList();
                if (itensPromocaoSemSaldo.Count > 0)
                {
                    foreach (var item in itensPromocaoSemSaldo)
                    {
                        var itemRegra = new RegrasRetorno();
                        itemRegra.ChaveRegistro = item.ChaveRegistro;
                        itemRegra.CodRegrasPromocoesItemSemSaldo = item.CodRegrasPromocoesItemSemSaldo;
                        itemRegra.Quantidade = item.Quantidade;
                        itemRegra.ValorUnitario = item.ValorUnitario;
                        itemRegra.PercentualDesconto = item.PercentualDesconto;
                        itemRegra.ValorDescontoUnitario = item.ValorDescontoUnitario;

                        GravaRegraItem(itemRegra);
                    }
                }
            } 
            else if (itensVenda.Count > 0)
            {
                foreach (var item in itensVenda)
                {
                    // Several results may share a key; each is written in turn to the same row, so
                    // the last one's values remain.
                    var itensRegra = regrasRetorno.Where(x => x.ChaveRegistro == item.ChaveRegistro).ToList();
                    if(itensRegra.Count > 0)
                    {
                        foreach (var itemRegra in itensRegra)
                        {
                            GravaRegraItem(itemRegra);
                        }
                    } 
                    else {
                        // An item with no result is reset to no promotion, so a promotion that no
                        // longer qualifies is removed and the total recomputed.
                        var itemRegra = new RegrasRetorno
                        {
                            ChaveRegistro = item.ChaveRegistro,
                            Quantidade = item.Quantidade,
                            ValorUnitario = item.ValorUnitario,
                            PercentualDesconto = item.PercentualDesconto,
                            ValorDescontoUnitario = item.ValorDescontoUnitario,
                            CodRegrasPromocoes = 0,
                            CodRegrasPromocoesItemSemSaldo = 0,
                            PercentualDescontoRegraPromocao = 0,
                            ValorDescontoUnitarioRegraPromocao = 0
                        };

                        GravaRegraItem(itemRegra);
                    }
                }
            } else
                return;

            // Reached after either branch; only an empty item list in the else path returns
            // without saving.
            if (_persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// Writes one result onto the row with key ChaveRegistro, touching only the promotion
        /// columns, ValorTotal and possibly PercentualDesconto.
        /// </summary>
        private void GravaRegraItem(RegrasRetorno itemRegra)
        {
            // Only the context's tracked entities are searched. An untracked row gets a stub
            // carrying just the key, so no query is run.
            TAB_OrdensServicosNewProdutos ordensServicosItens = _db.TAB_OrdensServicosNewProdutos.Local.Where(it => it.Cod == itemRegra.ChaveRegistro).FirstOrDefault();
            if(ordensServicosItens == null)
            {
                ordensServicosItens = new TAB_OrdensServicosNewProdutos();
                ordensServicosItens.Cod = itemRegra.ChaveRegistro;
            }

            // Forcing Unchanged and then flagging five properties makes SaveChanges update just
            // those columns, so the stub's default values for other columns are not written. On a
            // tracked row, any other pending property changes stop being marked as modified.
            _db.Entry<TAB_OrdensServicosNewProdutos>(ordensServicosItens).State = EntityState.Unchanged;
            _db.Entry(ordensServicosItens).Property(x => x.CodRegrasPromocoes).IsModified = true;
            _db.Entry(ordensServicosItens).Property(x => x.CodRegrasPromocoesItemSemSaldo).IsModified = true;
            _db.Entry(ordensServicosItens).Property(x => x.PercentualDescontoRegraPromocao).IsModified = true;
            _db.Entry(ordensServicosItens).Property(x => x.ValorDescontoUnitarioRegraPromocao).IsModified = true;
            _db.Entry(ordensServicosItens).Property(x => x.ValorTotal).IsModified = true;

            ordensServicosItens.Cod = itemRegra.ChaveRegistro;
            ordensServicosItens.CodRegrasPromocoes = itemRegra.CodRegrasPromocoes;
            ordensServicosItens.CodRegrasPromocoesItemSemSaldo = itemRegra.CodRegrasPromocoesItemSemSaldo;

            var aplicouDesconto = false;
            // A percentage takes precedence over a fixed amount. Example: unit value 50 and 10%
            // give a unit promotion discount of 5 passed to CalculaValorTotal, and the fixed
            // column is zeroed.
            if (itemRegra.PercentualDescontoRegraPromocao > 0)
            {
                ordensServicosItens.PercentualDescontoRegraPromocao = itemRegra.PercentualDescontoRegraPromocao;
                ordensServicosItens.ValorDescontoUnitarioRegraPromocao = decimal.Zero;
                ordensServicosItens.ValorTotal = new RegrasPromocoesHelpers(_db).CalculaValorTotal(itemRegra.Quantidade, itemRegra.ValorUnitario, 
                    itemRegra.PercentualDesconto, itemRegra.ValorDescontoUnitario, ((itemRegra.ValorUnitario ?? 0) * (itemRegra.PercentualDescontoRegraPromocao ?? 0) / 100), itemRegra.ValorAcrescimoUnitario);

                aplicouDesconto = true;
            }
            else if (itemRegra.ValorDescontoUnitarioRegraPromocao > 0)
            {
                ordensServicosItens.ValorDescontoUnitarioRegraPromocao = itemRegra.ValorDescontoUnitarioRegraPromocao;
                ordensServicosItens.PercentualDescontoRegraPromocao = decimal.Zero;
                ordensServicosItens.ValorTotal = new RegrasPromocoesHelpers(_db).CalculaValorTotal(itemRegra.Quantidade, itemRegra.ValorUnitario,
                    itemRegra.PercentualDesconto, itemRegra.ValorDescontoUnitario, itemRegra.ValorDescontoUnitarioRegraPromocao, itemRegra.ValorAcrescimoUnitario);

                aplicouDesconto = true;
            }
            else if((itemRegra.PercentualDescontoRegraPromocao == null || itemRegra.PercentualDescontoRegraPromocao == 0) &&
                (itemRegra.ValorDescontoUnitarioRegraPromocao == null || itemRegra.ValorDescontoUnitarioRegraPromocao == 0))
            {
                ordensServicosItens.PercentualDescontoRegraPromocao = decimal.Zero;
                ordensServicosItens.ValorDescontoUnitarioRegraPromocao = decimal.Zero;

                ordensServicosItens.ValorTotal = new RegrasPromocoesHelpers(_db).CalculaValorTotal(itemRegra.Quantidade, itemRegra.ValorUnitario,
                    itemRegra.PercentualDesconto, itemRegra.ValorDescontoUnitario, null, itemRegra.ValorAcrescimoUnitario);
            }

            // When the general configuration is 1, a promoted item loses its general discount.
            // PercentualDesconto must be flagged here because it was not among the properties
            // marked above. Example: a 10% promotion on 50 keeps the 5 per unit but drops a 3%
            // general discount.
            if(aplicouDesconto && (_db.ConfGeral.NaoConcederDescontoGeralItensPromocao ?? 0) == 1)
            {
                _db.Entry(ordensServicosItens).Property(x => x.PercentualDesconto).IsModified = true;
                ordensServicosItens.PercentualDesconto = 0;
                ordensServicosItens.ValorTotal = new RegrasPromocoesHelpers(_db).CalculaValorTotal(itemRegra.Quantidade, itemRegra.ValorUnitario, null, null, (itemRegra.PercentualDescontoRegraPromocao > 0 ? ((itemRegra.ValorUnitario ?? 0) * (itemRegra.PercentualDescontoRegraPromocao ?? 0) / 100) : (itemRegra.ValorDescontoUnitarioRegraPromocao ?? 0)),
                    itemRegra.ValorAcrescimoUnitario);
            }
        }

        /// <summary>
        /// Detaches the promotion from one item, records an interaction on the order, saves, and
        /// re-runs AplicarRegras in validate mode on the order.
        /// </summary>
        public void RemoveRegrasPromocoes(int codOrdensServicosProdutos, int codEmpresas, int codOS, int codStatus, DateTime dataVencimentoMaximo)
        {
            // The join with the rules table means an item whose promotion code is null or missing
            // from that table is not found, and the error below is thrown.
            var ordensServicosItens = _db.TAB_OrdensServicosNewProdutos
                                            .Join(_db.TAB_RegrasPromocoes, it => it.CodRegrasPromocoes, reg => reg.Cod, (it, reg) => new { it, reg })
                                            .Where(x => x.it.Cod == codOrdensServicosProdutos)
                                                .Select(x => x.it).FirstOrDefault();

            if (ordensServicosItens == null)
                throw new RegraDeNegocioException("Não foi possível localizar o item da ordem de serviço.");

            // The old code is kept before it is cleared, for the interaction text.
            var regra = ordensServicosItens.CodRegrasPromocoes ?? 0;

            ordensServicosItens.CodRegrasPromocoes = null;
            ordensServicosItens.PercentualDescontoRegraPromocao = null;
            ordensServicosItens.ValorDescontoUnitarioRegraPromocao = null;
            ordensServicosItens.CodRegrasPromocoesItemSemSaldo = null;
            // The total is recomputed with only the general percentage, a zero unit discount and
            // no promotion discount.
            ordensServicosItens.ValorTotal = new RegrasPromocoesHelpers(_db).CalculaValorTotal(ordensServicosItens.Quantidade ?? 0, ordensServicosItens.ValorUnidade,
                ordensServicosItens.PercentualDesconto, 0, null);
            // This flag makes later AplicarRegras and discount-total queries skip the item, so the
            // promotion is not reattached automatically.
            ordensServicosItens.NaoValidarRegraPromocao = true;

            _db.Entry<TAB_OrdensServicosNewProdutos>(ordensServicosItens).State = EntityState.Modified;
            _db.Entry(ordensServicosItens).Property(x => x.CodRegrasPromocoes).IsModified = true;
            _db.Entry(ordensServicosItens).Property(x => x.PercentualDescontoRegraPromocao).IsModified = true;
            _db.Entry(ordensServicosItens).Property(x => x.ValorDescontoUnitarioRegraPromocao).IsModified = true;
            _db.Entry(ordensServicosItens).Property(x => x.NaoValidarRegraPromocao).IsModified = true;
            _db.Entry(ordensServicosItens).Property(x => x.CodRegrasPromocoesItemSemSaldo).IsModified = true;
            _db.Entry(ordensServicosItens).Property(x => x.ValorTotal).IsModified = true;

            // Read without tracking, only to name the product in the interaction text.
            var produto = (from prod in _db.TAB_Produtos.AsNoTracking()
                           where prod.Cod == ordensServicosItens.CodProdutos
                           select prod.Descricao).FirstOrDefault();


            new GravarOrdensServicosNewInteracoes(_db).Gravar(new MV_OrdensServicosNewInteracoes
            {
                CodOrdensServicosNew = codOS,
                CodUsuarios = _db.SessionUser.Cod,
                CodOrdensServicosNewStatus = codStatus,
                Texto = string.Format("Removida Regra de Promoção [{0}] do produto [{1} - {2}]", regra, ordensServicosItens.CodProdutos, produto)
            }, false);

            // Saved before reapplying, because AplicarRegras queries the database and must see the
            // NaoValidarRegraPromocao flag. If AplicarRegras then throws, these changes remain
            // saved.
            _db.SaveChanges();

            AplicarRegras(ValidarQuantidadeItens.Validar, codEmpresas, dataVencimentoMaximo, codOS);
        }

        /// <summary>
        /// Sums the promotion discount of promoted, non-excluded rows as stored in the database, so
        /// unsaved changes are not counted.
        /// </summary>
        public decimal RetornaValorTotalDescontosPromocoesOrdensServicos(int codOrdensServicos)
        {
            var itens = _db.TAB_OrdensServicosNewProdutos
                    .Where(it => (codOrdensServicos > 0 ? it.CodOrdensServicosNew == codOrdensServicos : it.CodUsuarios == _db.SessionUser.Cod) &&
                                    (it.NaoValidarRegraPromocao ?? false) == false && it.CodRegrasPromocoes > 0)
                                            .Select(it => new
                                            {
                                                Quantidade = it.Quantidade ?? 0,
                                                PercentualDescontoRegraPromocao = it.PercentualDescontoRegraPromocao ?? 0,
                                                ValorDescontoUnitarioRegraPromocao = it.ValorDescontoUnitarioRegraPromocao ?? 0,
                                                ValorUnitario = it.ValorUnidade ?? 0,
                                            }).ToList();

            decimal valorTotal = 0;
            foreach(var item in itens)
            {
                // Example: quantity 2, unit value 50, 10% gives 2 × 5 = 10. With the percentage at
                // 0, quantity 4 and a fixed 3 give 12.
                if (item.PercentualDescontoRegraPromocao > 0)
                    valorTotal += item.Quantidade * ((item.ValorUnitario * item.PercentualDescontoRegraPromocao) / 100);
                else
                    valorTotal += item.Quantidade * item.ValorDescontoUnitarioRegraPromocao;
            }

            return valorTotal;
        }

        /// <summary>
        /// True only when the order configurator's first row enables promotions and the given
        /// status is marked to apply them.
        /// </summary>
        public bool ValidaRegrasPromocao(int codStatus)
        {
            var regrasPromocaoConfig = ConversorHelper.Bool(_db.TAB_OrdensServicosNewConfigurador.Select(x => x.UtilizarRegrasPromocoesOS).FirstOrDefault());
            var regrasPromocaoStatus = ConversorHelper.Bool(_db.TAB_OrdensServicosNewStatus.Where(x => x.Cod == codStatus).Select(x => x.AplicaRegraPromocao).FirstOrDefault());

            return (regrasPromocaoConfig && regrasPromocaoStatus);
        }
    }
}
