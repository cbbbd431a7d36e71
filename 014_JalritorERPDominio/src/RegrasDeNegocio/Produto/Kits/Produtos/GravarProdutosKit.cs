/*
 * Saves a whole kit from rows that share one parent product. Each row becomes a kit item with up
 * to five price entries, and items that are no longer sent are removed. The parent product's price
 * for each price type is set to the sum of item price times quantity. The public Gravar reserves
 * the TAB_ProdutosPrecos table and stages every change on one context through the private Gravar,
 * ExcluirProdutosKit and Preco. It calls SaveChanges once at the end and releases the reservation
 * in finally. Business rule errors are rethrown wrapping the original.
 */
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Precos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Produtos.Entidades;
using Jalritor.Util;
using Precos = Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Precos;
using Exception = Jalritor.Util.UI.Mensagens.Exception;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Produtos
{
    public class GravarProdutosKit
    {
        private DataBaseEntities _db;

        public GravarProdutosKit(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        
        /// <summary>
        /// Requires a non-empty list whose rows all have the same CodProdutosPai, otherwise it
        /// raises a business rule error; returns the kit item entities in input order.
        /// </summary>
        public List<TAB_ProdutosKit> Gravar(List<MV_ProdutosKitsConsulta> mvProdutosKitsConsulta)
        {
            try
            {
                if (mvProdutosKitsConsulta.Count == 0)
                {
                    throw new Exception.RegraDeNegocioException("Nenhum produto informado para formar o kit. Não foi possível gravar o mesmo.");
                }

                // For example, rows with parents 10, 10 and 12 give two distinct values and are
                // rejected.
                if (mvProdutosKitsConsulta.Select(x => x.CodProdutosPai).Distinct().Count() > 1)
                {
                    throw new Exception.RegraDeNegocioException("Foram informados mais de um produto pai neste kit. Não foi possível gravar o mesmo.");
                }

                //reserva as tabelas para inserção
                TabelasEmUso.Reservar(ref _db, new List<string> { nameof(TAB_ProdutosPrecos) });

                List<TAB_ProdutosKit> produtos = new List<TAB_ProdutosKit>();
                // Holds the code of an existing kit price row for the current slot, reset to 0 for
                // each filled slot.
                int cod = 0;

                MV_ProdutosKits mvProdutosKits;

                int codProdutosPrecosTipo = 0;
                
                foreach (var produtosKitsConsulta in mvProdutosKitsConsulta)
                {
                    mvProdutosKits = new MV_ProdutosKits();
                    mvProdutosKits.Cod = produtosKitsConsulta.Cod;
                    mvProdutosKits.CodProdutos = produtosKitsConsulta.CodProdutos;
                    mvProdutosKits.CodProdutosPai = produtosKitsConsulta.CodProdutosPai;
                    mvProdutosKits.Quantidade = produtosKitsConsulta.Quantidade;
                    mvProdutosKits.Edit = produtosKitsConsulta.Cod > 0;

                    //caso produto kit não seja edição, pesquisa o mesmo
                    if (produtosKitsConsulta.Cod == 0)
                    {
                        // A row sent with Cod 0 may still match an existing item with the same
                        // product and parent, so resending a product updates that row instead of
                        // adding a duplicate; FirstOrDefault yields 0 when nothing matches,
                        // keeping it a new item.
                        mvProdutosKits.Cod = _db.TAB_ProdutosKit.Where(x => x.CodProdutos == produtosKitsConsulta.CodProdutos && x.CodProdutosPai == produtosKitsConsulta.CodProdutosPai)
                                                               .Select(x => x.Cod)
                                                               .FirstOrDefault();
                        mvProdutosKits.Edit = mvProdutosKits.Cod > 0;
                    }

                    // Slots 1 to 5 are read by index; a slot whose price type code is 0 or less is
                    // skipped, so only filled price types produce entries.
                    for (int i = 1; i <= 5; i++)
                    {
                        codProdutosPrecosTipo = produtosKitsConsulta.getCodProdutosPrecosTipos(i);

                        if(codProdutosPrecosTipo > 0)
                        {
                            cod = 0;

                            if (mvProdutosKits.Cod > 0)
                            {
                                // The existing price row for this item and price type is looked up
                                // only when the item already exists; for a new item cod stays 0
                                // and the entry is treated as new.
                                cod = _db.TAB_ProdutosKitPrecos.Where(x => x.CodProdutosKit == mvProdutosKits.Cod && x.CodProdutosPrecosTipos == codProdutosPrecosTipo)
                                                               .Select(x => x.Cod)
                                                               .FirstOrDefault();
                            }
                            
                            mvProdutosKits.ProdutosKitPrecos.Add(new Precos.Entidades.MV_ProdutosKitPrecos()
                            {
                                Cod = cod,
                                CodProdutosKit = mvProdutosKits.Cod,
                                CodProdutosPrecosTipos = produtosKitsConsulta.getCodProdutosPrecosTipos(i),
                                Preco = produtosKitsConsulta.getPrecos(i),
                                Edit = cod > 0
                            });
                        }
                    }

                    // Each item is staged without saving, so every change of the kit is written by
                    // the single SaveChanges below.
                    produtos.Add(Gravar(mvProdutosKits, false));
                }
                
                // All rows share one parent, as checked above, so the first item's parent stands
                // for the whole kit.
                int codProdutosKitPai = produtos[0].CodProdutosPai;
                // Items matched by code or by product and parent appear in this list, so the query
                // below keeps them.
                List<int> codProdutosKitInformados = produtos.Select(y => y.Cod).ToList();

                // exclui os produtos do kit que não foram informados novamente
                List<TAB_ProdutosKit> produtosKitParaExcluir = _db.TAB_ProdutosKit.Where(x => x.CodProdutosPai == codProdutosKitPai && codProdutosKitInformados.Contains(x.Cod) == false).ToList();

                // Shares the context, so these removals are written by the same final SaveChanges,
                // and Excluir validates each item before removing it.
                ExcluirProdutosKit excluir = new ExcluirProdutosKit(_db);

                foreach (TAB_ProdutosKit prodKit in produtosKitParaExcluir)
                {
                    excluir.Excluir(prodKit.Cod, false);
                }

                // atualiza ou grava o preço que compoem o kit
                List<int> codProdutosPrecosTipoInformados = new List<int>();

                var repositorio = new RepositorioEF<TAB_ProdutosPrecos>() { Context = _db };

                TAB_ProdutosPrecos preco = null;
                Preco precoBLL = new Preco(_db);

                for (int i = 1; i <= 5; i++)
                {
                    // Price types come from the first row only, while every row's slot i price
                    // goes into the sum; for example, prices 5 and 3 with quantities 2 and 1 give
                    // 5*2 + 3*1 = 13.
                    codProdutosPrecosTipo = mvProdutosKitsConsulta[0].getCodProdutosPrecosTipos(i);

                    if (codProdutosPrecosTipo > 0)
                    {
                        codProdutosPrecosTipoInformados.Add(codProdutosPrecosTipo);

                        // A null result means the parent has no price of this type yet, which
                        // takes the insert branch below.
                        preco = precoBLL.RetornaPreco(mvProdutosKitsConsulta[0].CodProdutosPai, codProdutosPrecosTipo);

                        if (preco != null)
                        {
                            // The price is rewritten only when the sum differs; a stored 13
                            // against a new sum of 13 causes no write.
                            if (mvProdutosKitsConsulta.Sum(x => x.getPrecos(i) * x.Quantidade) != preco.Preco)
                            { //o preço do kit mudou, atualiza com a soma dos produtos
                                // The update passes true with the existing price code, while the
                                // insert below passes false and 0; the remaining arguments are the
                                // same in both calls.
                                precoBLL.Gravar(true, preco.Cod, mvProdutosKitsConsulta[0].CodProdutosPai, codProdutosPrecosTipo,
                                    mvProdutosKitsConsulta.Sum(x => x.getPrecos(i) * x.Quantidade), false, null, null, 4, null, true);
                            }
                        }
                        else
                        { //adiciona o preco do kit na list de precos
                            precoBLL.Gravar(false, 0, mvProdutosKitsConsulta[0].CodProdutosPai, codProdutosPrecosTipo,
                                mvProdutosKitsConsulta.Sum(x => x.getPrecos(i) * x.Quantidade), false, null, null, 4, null, true);
                        }
                    }
                }

                // Tables no longer informed are zeroed rather than deleted. Rows already at 0 are
                // skipped so they are not rewritten.
                List<TAB_ProdutosPrecos> precosAExcluir = _db.TAB_ProdutosPrecos.Where(x => codProdutosPrecosTipoInformados.Contains(x.CodProdutosPrecosTipos) == false
                                                                                             && x.CodProdutos == codProdutosKitPai
                                                                                             && x.Preco != 0).ToList();

                foreach (TAB_ProdutosPrecos item in precosAExcluir)
                {
                    precoBLL.Gravar(true, item.Cod, item.CodProdutos, item.CodProdutosPrecosTipos, 0.00M, false, null, null, 4, null, true);
                }

                //salva o produto e preco pai do kit
                _db.SaveChanges();

                // The returned entities are the ones tracked by the context that was just saved.
                return produtos;
            }
            catch (Exception.RegraDeNegocioException ex)
            {
                // Only business rule errors are wrapped; other exceptions propagate unchanged, and
                // the finally block still runs.
                throw new Exception.RegraDeNegocioException(ex.Message, ex);
            }
            finally
            {
                // This also runs when the empty-list or single-parent checks throw before the
                // reservation is made.
                Repositorio.TabelasEmUso.Liberar(ref _db);
            }
        }

        /// <summary>
        /// Loads an existing item or creates a new one, syncs its price rows with the entries sent,
        /// validates it, and then marks it modified or adds it to the context.
        /// </summary>
        private TAB_ProdutosKit Gravar(MV_ProdutosKits mvProdutosKits, bool persisteEntidade)
        {
            try
            {
                TAB_ProdutosKit produtoKit = null;

                var tipoValidacao = TipoDeValidacao.Criar;

                if (mvProdutosKits.Edit)
                {
                    produtoKit = _db.TAB_ProdutosKit.Find(mvProdutosKits.Cod);

                    if (produtoKit == null) throw new Exception.RegraDeNegocioException("Produto do kit não encontrado para ser editado.");

                    tipoValidacao = TipoDeValidacao.Alterar;
                }
                else
                {
                    produtoKit = new TAB_ProdutosKit();
                }

                //Remove os preços existentes que não estão vindo mais no novo kit
                if (produtoKit.TAB_ProdutosKitPrecos.Count > 0)
                {
                    // Removes the stored price rows whose price type is missing from the new
                    // entries; for example, stored types 1, 2 and 3 against new types 1 and 3
                    // remove type 2.
                    _db.TAB_ProdutosKitPrecos.RemoveRange(produtoKit.TAB_ProdutosKitPrecos
                                                                    .Where(x => mvProdutosKits.ProdutosKitPrecos.Select(y => y.CodProdutosPrecosTipos).ToList().Contains(x.CodProdutosPrecosTipos) == false).ToList());
                }

                produtoKit.CodProdutos = mvProdutosKits.CodProdutos;
                produtoKit.CodProdutosPai = mvProdutosKits.CodProdutosPai;
                produtoKit.Quantidade = mvProdutosKits.Quantidade;

                //salva os preços existentes e os novos - validade e edit são passados na MV
                if (mvProdutosKits.ProdutosKitPrecos.Count > 0)
                {
                    var produtoKitPreco = new GravarProdutosKitPrecos(_db);

                    foreach (var mvProdutosKitsPreco in mvProdutosKits.ProdutosKitPrecos)
                    {
                        // Receives the kit entity instead of its code, which can still be 0 for an
                        // item that has not been saved.
                        produtoKitPreco.Gravar(mvProdutosKitsPreco, produtoKit, false);
                    }
                }

                // Validation runs after the fields and prices are set, so it checks the final
                // values; the type is Alterar for edits and Criar otherwise.
                produtoKit.Validar(tipoValidacao, _db);

                //marca a entidade como alterada ou a adiciona
                if (mvProdutosKits.Edit)
                    _db.Entry(produtoKit).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_ProdutosKit.Add(produtoKit);

                if (persisteEntidade)
                    _db.SaveChanges();

                return produtoKit;
            }
            catch (Exception.RegraDeNegocioException ex)
            {
                throw new Exception.RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
