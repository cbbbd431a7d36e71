/*
 * Applies promotion rules to pre-sale items and writes the outcome back to TAB_PreVendaItens.
 * AplicarRegras builds the item list from the database, plus an optional item passed in, and loads
 * the rules for those products. It hands both to the Evvavex rules engine, whose two events are
 * answered by handlers that query the same context. The returned rules are written through
 * GravaRegrasPromocoes and GravaRegraItem, which update only the promotion columns and the total,
 * and items lacking balance end in a business exception. RemoveRegrasPromocoes clears one item's
 * rule, saves, and then reruns AplicarRegras, while the last methods sum promotion discounts and
 * read the configuration flags.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PreVenda.Interacoes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PreVenda.Interacoes.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Itens = Evvavex.RegrasPromocoes.Entidades.Itens;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPromocoes
{
    public class RegrasPromocoesPreVenda
    {
        /// <summary>
        /// Context shared by every method here and by each RegrasPromocoesHelpers created in them;
        /// items written by GravaRegraItem are tracked in it until someone saves.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// When false, GravaRegrasPromocoes only stages changes and SaveChanges is left to the
        /// caller; RemoveRegrasPromocoes saves whatever this flag says.
        /// </summary>
        private bool _persisteEntidade;

        public RegrasPromocoesPreVenda(DataBaseEntities db, bool persisteEntidade = false)
        {
            _db = db;
            _persisteEntidade = persisteEntidade;
        }


        #region Aplica/Verifica Promoções

        /// <summary>
        /// With codPreVenda 0 the items are the session user's rows instead of one pre-sale's rows;
        /// itemVenda, when given, is evaluated in place of its stored row.
        /// </summary>
        public void AplicarRegras(Evvavex.RegrasPromocoes.Util.Enumerados.ValidarQuantidadeItens validarQuantidadeItens,int codEmpresas, DateTime dataVencimentoPrazoMaximo, int codPreVenda = 0, Itens itemVenda = null)
        {
            try
            {
                // GravaRegraItem marks each changed column by hand, so automatic change scanning
                // is turned off for the run; the finally block turns it back on even when a rule
                // fails.
                _db.Configuration.AutoDetectChangesEnabled = false;

                Evvavex.RegrasPromocoes.RegrasPromocoes regrasPromocoes = new Evvavex.RegrasPromocoes.RegrasPromocoes();
                // The engine raises these events when it needs sold quantities or product groups,
                // so both handlers must be attached before RetornaRegrasPromocoes runs.
                regrasPromocoes.BuscaQuantidadeVendida += BuscaQuantidadeVendida;
                regrasPromocoes.BuscaProdutosGrupos += BuscaProdutosGrupos;

                var itensVenda = RetornaProdutosPreVenda(codPreVenda, itemVenda);

                var produtos = itensVenda.Select(x => x.CodProdutos).ToList();
                // Rules are loaded only for products present in the item list and only for the
                // given company.
                var regras = new RegrasPromocoesHelpers(_db).RetornaRegras(produtos,codEmpresas);
                
                var regrasRetorno = regrasPromocoes.RetornaRegrasPromocoes(itensVenda, regras,dataVencimentoPrazoMaximo,validarQuantidadeItens);

                GravaRegrasPromocoes(regrasRetorno,itensVenda,validarQuantidadeItens);
                
                // A non-empty MensagemItemSemSaldo marks a rule whose item lacks balance; the
                // check runs after GravaRegrasPromocoes has already staged, and possibly saved,
                // the results.
                var regrasVerificaSaldo = regrasRetorno.Where(x => x.MensagemItemSemSaldo != "").ToList();

                if (regrasVerificaSaldo.Count > 0)
                {
                    // The messages are joined with HTML line breaks, so the text is meant for HTML
                    // display.
                    var msgItem = string.Join("</br>", regrasVerificaSaldo.Select(x => x.MensagemItemSemSaldo).ToList());    
                    msgItem = msgItem += "<br><br><strong>Promoção não aplicada, altere a quantidade caso desejar aplicar a promoção.</strong>";

                    // The text gets '#' plus the no-balance rule code of the first flagged rule
                    // only, for example "...promoção.</strong>#17".
                    msgItem = string.Format("{0}#{1}", msgItem, regrasVerificaSaldo[0].CodRegrasPromocoesItemSemSaldo.ToString());
                    throw new RegraDeNegocioException(msgItem);
                }
  
            }
            catch (Exception e)
            {
                // Every exception, including the one thrown just above, is wrapped again with the
                // same message, so the '#' format reaches the caller unchanged.
                throw new RegraDeNegocioException(e.Message, e);
            }
            finally
            {
                _db.Configuration.AutoDetectChangesEnabled = true;
            }
        }

        private void BuscaQuantidadeVendida(object sender, Evvavex.RegrasPromocoes.Util.BuscaQuantidadeVendidaEventArgs e)
        {
            // The other two list arguments are always empty here, so only the rule code and the
            // item keys from the event select what is counted.
            e.QuantidadeVendida = new RegrasPromocoesHelpers(_db).RetornaQuantidadeItensVendidos(e.CodRegrasPromocoes, new List<int>(), e.CodItensVenda, new List<int>());
        }
        private void BuscaProdutosGrupos(object sender, Evvavex.RegrasPromocoes.Util.BuscaProdutosGruposEventArgs e)
        {
            // The product groups are loaded again on every request from the engine, with no
            // filter.
            e.ProdutosGrupos = new RegrasPromocoesHelpers(_db).RetornaGruposProdutos();
        }

        /// <summary>
        /// Returns the passed item first, then the stored rows as engine items; rows flagged
        /// NaoValidarRegraPromocao are left out, with null counted as false.
        /// </summary>
        private List<Itens> RetornaProdutosPreVenda(int codPreVenda, Itens itemVenda = null)
        {
            var lstItensVenda = new List<Itens>();

            var chaveRegistro = 0;
            
            if (itemVenda != null)
            {
                lstItensVenda.Add(new Itens()
                {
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
                    ValorAcrescimoUnitario = itemVenda.ValorAcrescimoUnitario,
                    CodProdutosMarcas = itemVenda.CodProdutosMarcas,
                    CodProdutosPrecosTipos = itemVenda.CodProdutosPrecosTipos
                });

                // The remembered key drops the stored row with the same Cod, so the passed item
                // replaces its saved version instead of appearing twice.
                chaveRegistro = itemVenda.ChaveRegistro;
            }
            
            // The join with TAB_Produtos supplies group, description and brand. A row whose
            // product code is missing from TAB_Produtos is not returned.
            lstItensVenda.AddRange((from it in _db.TAB_PreVendaItens
                                    join prod in _db.TAB_Produtos on it.CodProdutos equals prod.Cod 
                                    where (codPreVenda > 0 ? it.CodPreVenda == codPreVenda : it.CodUsuarios == _db.SessionUser.Cod) 
                                    && (it.NaoValidarRegraPromocao ?? false) == false 
                                    && (chaveRegistro > 0 ? it.Cod != chaveRegistro : true)
                                    select new Itens
                                    {
                                        // Null quantity and codes become 0, while price, discounts
                                        // and surcharge stay nullable for CalculaValorTotal.
                                        ChaveRegistro = it.Cod,
                                        CodProdutos = it.CodProdutos ?? 0,
                                        CodProdutosGrupos = prod.CodProdutosGrupos ?? 0,
                                        DescricaoProduto = prod.Descricao,
                                        Quantidade = it.Quantidade ?? 0,
                                        ValorUnitario = it.Preco,
                                        CodRegrasPromocoes = it.CodRegrasPromocoes,
                                        CodRegrasPromocoesItemSemSaldo = it.CodRegrasPromocoesItemSemSaldo,
                                        PercentualDesconto = it.DescontoPercentual,
                                        ValorDescontoUnitario = it.DescontoValor,
                                        ValorAcrescimoUnitario = it.AcrescimoValor,
                                        CodProdutosMarcas = prod.CodProdutosMarcas ?? 0,
                                        CodProdutosPrecosTipos = it.CodTabelaPreco ?? 0
                                    }).ToList());

            return lstItensVenda;
        }

        /// <summary>
        /// Decides which items get a rule, a no-balance code or a cleared promotion. When the item
        /// list is empty and the first case does not apply, it returns early without saving.
        /// </summary>
        private void GravaRegrasPromocoes(List<Evvavex.RegrasPromocoes.Entidades.RegrasRetorno> regrasRetorno, List<Itens> itensVenda,Evvavex.RegrasPromocoes.Util.Enumerados.ValidarQuantidadeItens validarQuantidadeItens)
        {
            //Limpar itens que nao são mais aptos pelas regras
            if (validarQuantidadeItens == Evvavex.RegrasPromocoes.Util.Enumerados.ValidarQuantidadeItens.NaoValidarQuantidadeItensPromocao && regrasRetorno.Count == 0)
            {
                // In this case only items holding a no-stock rule code are written. The new object
                // copies the key, that code and the item's quantity, price, discounts and
                // surcharge, and the other flagged columns take the object's default values.
                List<Itens> itensSemSaldo = itensVenda.Where(x => x.CodRegrasPromocoesItemSemSaldo > 0).ToList();
                if (itensSemSaldo.Count > 0)
                {
                    foreach (var itemSaldo in itensSemSaldo)
                    {
                        var regraRetorno = new Evvavex.RegrasPromocoes.Entidades.RegrasRetorno();
                        regraRetorno.ChaveRegistro = itemSaldo.ChaveRegistro;
                        regraRetorno.CodRegrasPromocoesItemSemSaldo = itemSaldo.CodRegrasPromocoesItemSemSaldo;
                        regraRetorno.Quantidade = itemSaldo.Quantidade;
                        regraRetorno.ValorUnitario = itemSaldo.ValorUnitario;
                        regraRetorno.PercentualDesconto = itemSaldo.PercentualDesconto;
                        regraRetorno.ValorDescontoUnitario = itemSaldo.ValorDescontoUnitario;
                        regraRetorno.ValorAcrescimoUnitario = itemSaldo.ValorAcrescimoUnitario;
                        
                        GravaRegraItem(regraRetorno);
                    }
                }
            }
            else if(itensVenda.Count > 0)
            {
                // An item with returned rules has each of them written in turn. An item without
                // any gets a record zeroing its rule code, no-balance code and both promotion
                // discounts, which removes an earlier promotion.
                foreach (var item in itensVenda)
                {
                    var regrasItem = regrasRetorno.Where(x => x.ChaveRegistro == item.ChaveRegistro).ToList();
                    if (regrasItem.Count > 0)
                    {
                        foreach (var itemRegra in regrasItem)
                        {
                            GravaRegraItem(itemRegra);
                        }
                    }
                    else
                    {
                        var itemLimpa = new Evvavex.RegrasPromocoes.Entidades.RegrasRetorno();
                        itemLimpa.ChaveRegistro = item.ChaveRegistro;
                        itemLimpa.Quantidade = item.Quantidade;
                        itemLimpa.ValorUnitario = item.ValorUnitario;
                        itemLimpa.PercentualDesconto = item.PercentualDesconto;
                        itemLimpa.ValorDescontoUnitario = item.ValorDescontoUnitario;
                        itemLimpa.ValorAcrescimoUnitario = item.ValorAcrescimoUnitario;
                        itemLimpa.CodRegrasPromocoes = 0;
                        itemLimpa.CodRegrasPromocoesItemSemSaldo = 0;
                        itemLimpa.PercentualDescontoRegraPromocao = 0;
                        itemLimpa.ValorDescontoUnitarioRegraPromocao = 0;
                        GravaRegraItem(itemLimpa);
                    }
                }
            }
            else
                return;
            
            // This is reached after either branch above, even when the no-balance branch wrote
            // nothing.
            if (_persisteEntidade)
                _db.SaveChanges();
        }
        /// <summary>
        /// Looks only in the context's Local cache, not the database. An untracked row is attached
        /// as a stub holding just Cod, in state Unchanged, so the update touches only the columns
        /// marked below.
        /// </summary>
        private void GravaRegraItem(Evvavex.RegrasPromocoes.Entidades.RegrasRetorno itemRegra)
        {
            var itemGrava = _db.TAB_PreVendaItens.Local.Where(it => it.Cod == itemRegra.ChaveRegistro).FirstOrDefault();
            var entry = (System.Data.Entity.Infrastructure.DbEntityEntry<TAB_PreVendaItens>)null;

            if (itemGrava == null)
            {
                itemGrava = new TAB_PreVendaItens();
                itemGrava.Cod = itemRegra.ChaveRegistro;
                entry = _db.Entry(itemGrava);
                entry.State = System.Data.Entity.EntityState.Unchanged;
            }
            else
                entry = _db.Entry(itemGrava);

            // These columns are sent on save, so the stub's other default values are never
            // written; DescontoPercentual is added only in the last block.
            entry.Property(x => x.CodRegrasPromocoes).IsModified = true;
            entry.Property(x => x.CodRegrasPromocoesItemSemSaldo).IsModified = true;
            entry.Property(x => x.PercentualDescontoRegraPromocao).IsModified = true;
            entry.Property(x => x.ValorDescontoUnitarioRegraPromocao).IsModified = true;
            entry.Property(x => x.DescontoValor).IsModified = true;
            entry.Property(x => x.Total).IsModified = true;

            itemGrava.CodRegrasPromocoes = itemRegra.CodRegrasPromocoes;
            itemGrava.CodRegrasPromocoesItemSemSaldo = itemRegra.CodRegrasPromocoesItemSemSaldo;
            // DescontoValor always takes the item's ordinary unit discount; the last block may
            // reset it.
            itemGrava.DescontoValor = itemRegra.ValorDescontoUnitario;
            bool bCalculaTotal = false;
            // A percentage takes precedence over a fixed amount and is turned into a unit value.
            // For example, price 50 at 10% passes 5 as the promotion unit discount, and the fixed
            // promotion value is stored as 0.
            if (itemRegra.PercentualDescontoRegraPromocao > 0)
            {
                itemGrava.PercentualDescontoRegraPromocao = itemRegra.PercentualDescontoRegraPromocao;
                itemGrava.ValorDescontoUnitarioRegraPromocao = 0;
                itemGrava.Total = new RegrasPromocoesHelpers(_db).CalculaValorTotal(itemRegra.Quantidade, itemRegra.ValorUnitario, itemRegra.PercentualDesconto, itemRegra.ValorDescontoUnitario, ((itemRegra.ValorUnitario ?? 0) * itemRegra.PercentualDescontoRegraPromocao / 100), itemRegra.ValorAcrescimoUnitario);
                bCalculaTotal = true;
            }
            else
            {
               // A fixed promotion discount per unit is used only when no positive percentage
               // exists; the percentage column is then stored as 0.
               if(itemRegra.ValorDescontoUnitarioRegraPromocao > 0)
                {
                    itemGrava.ValorDescontoUnitarioRegraPromocao = itemRegra.ValorDescontoUnitarioRegraPromocao;
                    itemGrava.PercentualDescontoRegraPromocao = 0;
                    itemGrava.Total = new RegrasPromocoesHelpers(_db).CalculaValorTotal(itemRegra.Quantidade, itemRegra.ValorUnitario, itemRegra.PercentualDesconto, itemRegra.ValorDescontoUnitario, (itemRegra.ValorDescontoUnitarioRegraPromocao), itemRegra.ValorAcrescimoUnitario);
                    bCalculaTotal = true;
                }
               else if ((itemRegra.PercentualDescontoRegraPromocao == null || itemRegra.PercentualDescontoRegraPromocao == 0) &&
                  (itemRegra.ValorDescontoUnitarioRegraPromocao == null || itemRegra.ValorDescontoUnitarioRegraPromocao == 0))
                {
                    itemGrava.PercentualDescontoRegraPromocao = 0;
                    itemGrava.ValorDescontoUnitarioRegraPromocao = 0;
                    itemGrava.Total = new RegrasPromocoesHelpers(_db).CalculaValorTotal(itemRegra.Quantidade, itemRegra.ValorUnitario, itemRegra.PercentualDesconto, itemRegra.ValorDescontoUnitario, null, itemRegra.ValorAcrescimoUnitario);
                }
            }

            // When the configuration forbids general discounts on promoted items, the percentage
            // and value discounts are zeroed and the total is recomputed. For example, qty 2,
            // price 50 and 10% promotion keep only the unit promotion discount of 5 plus any
            // surcharge.
            if (bCalculaTotal && _db.ConfGeral.NaoConcederDescontoGeralItensPromocao == 1)
            {
                entry.Property(x => x.DescontoPercentual).IsModified = true;

                itemGrava.DescontoPercentual = 0;
                itemGrava.DescontoValor = 0;
                itemGrava.Total = new RegrasPromocoesHelpers(_db).CalculaValorTotal(itemRegra.Quantidade, itemRegra.ValorUnitario, null, null, (itemRegra.PercentualDescontoRegraPromocao > 0 ? ((itemRegra.ValorUnitario ?? 0) * (itemRegra.PercentualDescontoRegraPromocao ?? 0) / 100) : (itemRegra.ValorDescontoUnitarioRegraPromocao ?? 0)), itemRegra.ValorAcrescimoUnitario);
            }
        }
        /// <summary>
        /// Clears the promotion from one item, records an interaction on the pre-sale, saves, and
        /// re-applies the rules to the remaining items.
        /// </summary>
        public void RemoveRegrasPromocoes(int codPreVendaItens,int codEmpresas, int codPreVenda, int codStatus, DateTime dataVencimentoMaximo)
        {
            // The inner join with TAB_RegrasPromocoes finds the item only when its rule code
            // matches an existing rule; an item without one raises the exception below.
            var preVendaItensItens = (from it in _db.TAB_PreVendaItens join reg in _db.TAB_RegrasPromocoes on it.CodRegrasPromocoes equals reg.Cod where it.Cod == codPreVendaItens select it).FirstOrDefault();
            if (preVendaItensItens == null)
                throw new RegraDeNegocioException("Não foi possível localizar o item da pré-venda.");

            // Keeps the item's rule code, read before it is cleared, for the interaction text.
            int codItensVenda = preVendaItensItens.CodRegrasPromocoes ?? 0;

            preVendaItensItens.CodRegrasPromocoes = null;
            preVendaItensItens.PercentualDescontoRegraPromocao = null;
            preVendaItensItens.ValorDescontoUnitarioRegraPromocao = null;
            preVendaItensItens.CodRegrasPromocoesItemSemSaldo = null;
            // This flag keeps the item out of RetornaProdutosPreVenda and
            // RetornaValorTotalDescontosPromocoesPreVenda, so the rerun below cannot give it the
            // promotion again.
            preVendaItensItens.NaoValidarRegraPromocao = true;
            // The total is recomputed with a null promotion discount, so only price, ordinary
            // discounts and surcharge remain.
            preVendaItensItens.Total = new RegrasPromocoesHelpers(_db).CalculaValorTotal(preVendaItensItens.Quantidade ?? 0, preVendaItensItens.Preco, preVendaItensItens.DescontoPercentual, preVendaItensItens.DescontoValor, null, preVendaItensItens.AcrescimoValor);
            
            // Setting Modified already marks every property; the lines that follow mark the
            // promotion columns and the total again by name.
            _db.Entry(preVendaItensItens).State = System.Data.Entity.EntityState.Modified;

            _db.Entry(preVendaItensItens).Property(x => x.CodRegrasPromocoes).IsModified = true;
            _db.Entry(preVendaItensItens).Property(x => x.PercentualDescontoRegraPromocao).IsModified = true;
            _db.Entry(preVendaItensItens).Property(x => x.ValorDescontoUnitarioRegraPromocao).IsModified = true;
            _db.Entry(preVendaItensItens).Property(x => x.NaoValidarRegraPromocao).IsModified = true;
            _db.Entry(preVendaItensItens).Property(x => x.CodRegrasPromocoesItemSemSaldo).IsModified = true;
            _db.Entry(preVendaItensItens).Property(x => x.Total).IsModified = true;
            
            //Gravar Interação
            var itemDescricao = (from w in _db.TAB_Produtos.AsNoTracking() where w.Cod == preVendaItensItens.CodProdutos select w.Descricao).FirstOrDefault();
            new GravarInteracao(_db).Gravar(new MV_PreVendaInteracoes()
            {
                CodPreVenda = codPreVenda,
                CodUsuarios = _db.SessionUser.Cod,
                Data = DateTime.Now,
                Texto = string.Format("Removida Regra de Promoção [{0}] do produto [{1} - {2}]", codItensVenda, preVendaItensItens.CodProdutos, itemDescricao),
                Status = codStatus
            }, false);
            // The save must come before AplicarRegras, whose query reads the database and would
            // otherwise still see the item without its NaoValidarRegraPromocao flag.
            _db.SaveChanges();
            // The remaining items are re-evaluated with quantity validation, so a no-balance case
            // can end this call with a RegraDeNegocioException after the removal is already saved.
            AplicarRegras(Evvavex.RegrasPromocoes.Util.Enumerados.ValidarQuantidadeItens.Validar, codEmpresas, dataVencimentoMaximo, codPreVenda);
        }
        
        #endregion

        /// <summary>
        /// Sums promotion discounts over items that have a rule code and are not flagged to skip.
        /// Ordinary discounts are not included, and codPrevenda 0 selects the session user's rows.
        /// </summary>
        public decimal RetornaValorTotalDescontosPromocoesPreVenda(int codPrevenda)
        {
            var lstItens = _db.TAB_PreVendaItens.Where(it => (codPrevenda > 0 ? it.CodPreVenda == codPrevenda : it.CodUsuarios == _db.SessionUser.Cod) && (it.NaoValidarRegraPromocao ?? false) == false && it.CodRegrasPromocoes > 0);
            var itensVenda = lstItens.Select(it => new { Quantidade = it.Quantidade ?? 0, PercentualDescontoRegraPromocao = it.PercentualDescontoRegraPromocao ?? 0, ValorDescontoUnitarioRegraPromocao = it.ValorDescontoUnitarioRegraPromocao ?? 0, ValorUnitario = it.Preco ?? 0 }).ToList();

            decimal vlrTotalDescontoPromo = 0;
            foreach (var itenVenda in itensVenda)
            {
                // A percentage wins here as well. For example, qty 3, price 20 and 15% add 3 × 3 =
                // 9; otherwise quantity × fixed unit discount is added.
                if (itenVenda.PercentualDescontoRegraPromocao > 0)
                    vlrTotalDescontoPromo += itenVenda.Quantidade * (itenVenda.ValorUnitario * itenVenda.PercentualDescontoRegraPromocao / 100);
                else
                    vlrTotalDescontoPromo += itenVenda.Quantidade * itenVenda.ValorDescontoUnitarioRegraPromocao;
            }

            return vlrTotalDescontoPromo;
        }

        public bool ValidaRegrasPromocao(int codStatus)
        {
            // Reads the AplicaRegraPromocao flag of the given status; both it and the global
            // setting must hold for a true result.
            var bAplicaRegraPromocaoStatus = ConversorHelper.Bool((from it in _db.TAB_PreVendaConfiguradorStatus where it.Cod == codStatus select it.AplicaRegraPromocao).FirstOrDefault());
            return ValidaRegrasPromocao() && bAplicaRegraPromocaoStatus;
        }

        public bool ValidaRegrasPromocao()
        {
            // Only the global pre-sale setting decides here, whatever the status.
            return ConversorHelper.Bool(_db.ConfPreVenda.UtilizarRegrasPromocoesPreVenda);
        }
    }
}
