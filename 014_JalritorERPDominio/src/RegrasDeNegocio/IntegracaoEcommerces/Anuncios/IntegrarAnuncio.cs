/*
 * Sends selected listings for a Mercado Livre store to the marketplace and writes the outcome back
 * to the database. Integrar checks the product selection, loads the products and their mapped
 * variants, then pairs each product with each listing whose product row matches and submits it
 * through ECommerces. Each submission's result goes to GravaRetornosAnuncioIntegrado, which
 * deletes, updates or rejects the listing and its variants from the returned messages. Both
 * methods share one DataBaseEntities context and the store record loaded in the constructor, and
 * saved changes from earlier listings remain if a later one throws.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Anuncios;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Anuncios.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.ProdutoAnuncioVariante;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.ProdutoAnuncioVariante.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.ECommerces;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Anuncios
{
    using Produto = Jalritor.Integracoes.ECommerces.Entidades.Produto;
    public class IntegrarAnuncio
    {
        /// <summary>
        /// Context used for every query, save and delete in the class; it is the caller's instance
        /// when one is passed.
        /// </summary>
        DataBaseEntities _db;
        ECommerceConfiguracao eCommerceConfiguracao;
        /// <summary>
        /// Store label used only inside the message for a variant that fails to save.
        /// </summary>
        string LojaIntegrar;
        /// <summary>
        /// Store record looked up by the configuration code; its Tipo decides whether anything is
        /// sent, and its Cod scopes the variant and listing queries.
        /// </summary>
        TAB_ECommerce Ecommerce;
        public IntegrarAnuncio(ECommerceConfiguracao eCommerceConfiguracao, DataBaseEntities db = null, string integrarCom = "")
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
            this.eCommerceConfiguracao = eCommerceConfiguracao;
            LojaIntegrar = integrarCom;
            // Runs once per instance, so a change to the store record afterwards is not seen by
            // later calls.
            Ecommerce = new PesquisarECommerce(db).Pesquisar(eCommerceConfiguracao.Cod);
        }

        /// <summary>
        /// Returns the accumulated messages, one per line, or an empty string when everything
        /// succeeded or the store is not Mercado Livre.
        /// </summary>
        public string Integrar(List<MV_ProdutosEcommerceAnuncios> anunciosIntegrar, List<FiltrosProdutosIntegrar> produtos, bool excluir, MV_ProdutosCamposEspecificos camposEspecificos = null,bool excluirGrades= false)
        {
            string retorno = string.Empty;
            List<MV_ProdutosIntegrar> _produtosIntegrar = new List<MV_ProdutosIntegrar>();
            List<MV_ProdutosVarianteIntegrar> _varianteProdutosDestino = new List<MV_ProdutosVarianteIntegrar>();
            // The limit counts distinct product codes, so the same product repeated with several
            // grade types counts once.
            if (produtos.Select(x => x.Cod).Distinct().Count() > 25)
                throw new RegraDeNegocioException("Podem ser selecionados no máximo 25 diferentes produtos."); // Verifica o limite máximo de produtos a serem selecionados de uma vez antes de concluir a consulta dos produtos.
            if (produtos.Count == 0)
                throw new RegraDeNegocioException("Nenhum produto selecionado!");

            // The last two arguments ask for the whole selection, from position 0 through
            // produtos.Count items.
            _produtosIntegrar = new ConsultaProdutosIntegrar(Ecommerce, _db).Consultar(produtos, 0, produtos.Count);

            _varianteProdutosDestino = new ConsultaProdutosVariantesAnunciosIntegrar(Ecommerce.Cod, _db).CarregarDados(produtos).ToList();//--traz as variantes mapeadas para preenchimento do 
            if (Ecommerce.Tipo == TipoECommerce.MercadoLivre)
            {
                // With excluirGrades every variant of a selected product is flagged for update.
                // Otherwise product code and grade type are tested as separate lists: selecting
                // product 1 grade 7 and product 2 grade 9 also flags product 1's grade 9 variant.
                if (excluirGrades) _varianteProdutosDestino.Where(x => produtos.Select(y => y.Cod).ToList().Contains(x.CodProdutos)).ToList().ForEach(x => x.GradeAtualizacao=true);
                else _varianteProdutosDestino.Where(x => produtos.Select(y => y.Cod).ToList().Contains(x.CodProdutos) &&
                produtos.Select(y => y.CodProdutoGradeTipo).ToList().Contains(x.CodProdutosGradeTipo)).ToList().ForEach(x => x.GradeAtualizacao = true);
            }
            ECommerces _eCommerce = new ECommerces(eCommerceConfiguracao);
            // Reused across iterations and replaced by the result of each submission.
            Produto produtoIntegrar = null;
            if (Ecommerce.Tipo == TipoECommerce.MercadoLivre)//-- para o ML deve enviar cada anucio por vez, assim seleciona o anuncio caso exista para ser integrado ao ML
            {
                // Every product is crossed with every listing; the same prdInt object is
                // overwritten per listing, so it holds the last listing's values afterwards.
                foreach (MV_ProdutosIntegrar prdInt in _produtosIntegrar)
                {
                    foreach (MV_ProdutosEcommerceAnuncios anuncio in anunciosIntegrar)
                    {
                        prdInt.CodigoProdutoIntegracao = anuncio.CodProdutoIntegracao;
                        prdInt.Preco = anuncio.Preco;
                        // A listing is deleted if the whole call asks for deletion or the listing
                        // itself is marked for it.
                        prdInt.Excluir = excluir || anuncio.Excluir;
                        prdInt.TipoAnuncioIntegracao = anuncio.TipoAnuncioIntegracao;

                        // The product is built before the ownership check below, so this work is
                        // also done for pairs that are then skipped.
                        produtoIntegrar = new IntegrarProduto(eCommerceConfiguracao).PopulaProdutoIntegrar(prdInt, _varianteProdutosDestino, new List<MV_ProdutosCatalogosIntegrar>(), excluir, true);
                        var prodEcommerceAnuncio = _db.TAB_ProdutosECommerce.Find(anuncio.CodProdutosEcommerce);
                        // Skips a listing whose product row belongs to another product; when the
                        // row is not found the listing is still sent.
                        if (prodEcommerceAnuncio != null && prodEcommerceAnuncio.CodProdutos != produtoIntegrar.Cod)
                            continue;
                        produtoIntegrar.Nome = anuncio.Descricao;
                        if (camposEspecificos != null)
                        {
                            // The category is always replaced when specific fields are given, but
                            // the category attributes are sent only when not deleting.
                            produtoIntegrar.CodigoCategoriasIntegracao = camposEspecificos.CodigoCategoriasIntegracao;
                            if(!excluir)
                            {
                                produtoIntegrar.JsonAtributosCategoria = camposEspecificos.JsonAtributosCategoria;
                            }
                        }

                        // The returned object carries the outcome: MensagemErro, status, external
                        // code and per-variant results, all read by GravaRetornosAnuncioIntegrado.
                        produtoIntegrar = _eCommerce.IntegrarProduto(produtoIntegrar);

                        // A thrown error here leaves the loops, so later listings are not sent
                        // while earlier ones stay saved.
                        string retornoAnuncio = GravaRetornosAnuncioIntegrado(produtoIntegrar, anuncio, excluir);
                        // A newline is added only between two non-empty messages.
                        retorno += (!string.IsNullOrEmpty(retorno) && !string.IsNullOrEmpty(retornoAnuncio) ? Environment.NewLine : "") + retornoAnuncio;
                    }
                }
            }
            return retorno;
        }

        /// <summary>
        /// Chooses one of three paths from MensagemErro: "EXCLUIR" in any letter case deletes the
        /// listing, any other text throws, and none saves the results.
        /// </summary>
        public string GravaRetornosAnuncioIntegrado(Produto produto, MV_ProdutosEcommerceAnuncios anuncio, bool excluir)
        {
            try
            {
                string retorno = string.Empty;
                var quebra = Environment.NewLine;

                if (!string.IsNullOrEmpty(produto.MensagemErro) && produto.MensagemErro.ToUpper() == "EXCLUIR")  //procedimento somente para o ML de deletar anúncios
                {
                    // All variant rows of the listing are removed first, then the listing row
                    // itself.
                    var codigosVarAExc = (from var in _db.TAB_ProdutosEcommerceAnunciosVariantes
                                          where var.CodProdutosEcommerceAnuncios == anuncio.Cod
                                          select var.Cod).ToArray();
                    if (codigosVarAExc.Length > 0)
                    {
                        foreach (var code in codigosVarAExc)
                            new ExcluirAnuncioVariantes(_db).Excluir(code, false);                        
                    }
                    new ExcluirAnuncios(_db).Excluir(anuncio.Cod, false, false);
                }
                else if (!string.IsNullOrEmpty(produto.MensagemErro))
                {
                    // Throwing here skips the final save, leaving nothing of this listing written
                    // to the context.
                    throw new RegraDeNegocioException(produto.MensagemErro);
                }
                else
                {
                    anuncio.StatusAnuncioIntegracao = produto.StatusAnuncioIntegracao;
                    anuncio.CodProdutoIntegracao = produto.CodigoProdutoIntegracao;
                    // The saved listing is linked to each variant row below.
                    var anunciosADB = new GravarAnuncios(_db).Gravar(anuncio, false);
                    foreach (var variante in produto.Variantes)
                    {
                        if (string.IsNullOrEmpty(variante.MensagemErro))
                        {
                            MV_ProdutoAnuncioVariantes produtoAnuncioVariante = new MV_ProdutoAnuncioVariantes()
                            {
                                Cod = variante.CodProdutosEcommerceVariantes,
                                Editar = true,
                                CodigoVarianteIntegracao = variante.CodigoVarianteIntegracao,
                                TAB_ProdutosECommerceAnuncios = anunciosADB
                            };
                            // A zero variant code means no existing row, so the variant is
                            // inserted instead of edited.
                            if (variante.CodProdutosEcommerceVariantes == 0) produtoAnuncioVariante.Editar = false;
                            // Variant Cod has the form product-grade: "123-45" sets grade type 45,
                            // while "123" or "123-0" leaves it unset.
                            if (variante.Cod.Split('-').Count() > 1)
                            {
                                if (variante.Cod.Split('-')[1].Int() > 0)
                                {
                                    produtoAnuncioVariante.CodProdutosGradeTipo = variante.Cod.Split('-')[1].Int();
                                }

                            }
                            produtoAnuncioVariante.DataIntegracao = DateTime.Now;
                            // A rule error for one variant is collected into the message and the
                            // remaining variants still run.
                            try
                            {
                                new GravarAnuncioVariantes(_db).Gravar(produtoAnuncioVariante, false);
                            }
                            catch (RegraDeNegocioException ex)
                            {
                                retorno += (!String.IsNullOrEmpty(retorno) ? quebra : "") + "Ocorreu um erro na integração da variante do produto com o e-commerce. Produto [" + variante.Cod.Split('-')[0] + "] " + (variante.Cod.Split('-').Count() > 1 ? "Grade: [" + variante.Cod.Split('-')[1] + "] " : "") + "não vinculado com sua loja " + LojaIntegrar + ". Motivo: " + ex.Message;
                            }
                        }
                        else if (variante.MensagemErro.ToUpper() == "EXCLUIR")
                        {
                            // Gathers grade types of every flagged variant of the product, not
                            // only this one, so repeated "EXCLUIR" variants repeat the same
                            // deletion.
                            var codGradesTipo = produto.Variantes.Where(x=>x.GradeAtualizacao).Select(x => x.CodProdutosGradeTipo).ToList();
                            // Kept as a query and used inside the next one; it covers every
                            // listing of this product in this store.
                            var codAnuncios = from prodEcom in _db.TAB_ProdutosECommerce
                                              join prodEcAn in _db.TAB_ProdutosEcommerceAnuncios
                                              on prodEcom.Cod equals prodEcAn.CodProdutosEcommerce
                                              where prodEcom.CodProdutos == produto.Cod && prodEcom.CodECommerce == Ecommerce.Cod
                                              select prodEcAn.Cod;
                            // Variant rows with no grade type are compared as grade type 0.
                            var codVariantesDelete = _db.TAB_ProdutosEcommerceAnunciosVariantes
                                                     .Where(var => codGradesTipo.Contains(var.CodProdutosGradeTipo ?? 0) && codAnuncios.Contains(var.CodProdutosEcommerceAnuncios))
                                                     .Select(var => var.Cod).ToList();
                            if (codVariantesDelete.Count>0)
                            {
                                foreach (var cod in codVariantesDelete)
                                    new ExcluirAnuncioVariantes(_db).Excluir(cod, false);
                            }
                        }
                        else
                        {
                            retorno += (!String.IsNullOrEmpty(retorno) ? quebra : "") + "Ocorreu um erro na integração da variante do produto com o e-commerce. Produto [" + variante.Cod.Split('-')[0] +
                                    "] " + (variante.Cod.Split('-').Count() > 1 ? "Grade: [" + variante.Cod.Split('-')[1] + "] " : "") + ". Motivo: " + variante.MensagemErro;
                        }
                    }
                }
                try
                {
                    // Saves the listing, variant and delete changes before the product row is
                    // updated.
                    _db.SaveChanges();
                    var prodEcommerceBanco = _db.TAB_ProdutosECommerce.Find(anuncio.CodProdutosEcommerce);
                    // On deletion the product row keeps its date and error unchanged.
                    if (!excluir && prodEcommerceBanco != null)
                    {
                        if (string.IsNullOrEmpty(retorno))
                        {
                            // The integration date is written only when no variant reported a
                            // problem; otherwise the messages go to ErroIntegracao through
                            // TextoHelper.Substring with 0 and 1000.
                            prodEcommerceBanco.DataIntegracao = DateTime.Now;
                        }
                        else
                        {
                            prodEcommerceBanco.ErroIntegracao = TextoHelper.Substring(retorno, 0, 1000);
                        }
                        // Marks the whole entity as modified so the second save writes it.
                        _db.Entry(prodEcommerceBanco).State = EntityState.Modified; 
                        _db.SaveChanges();
                    }
                    
                }
                catch (RegraDeNegocioException ex)
                {
                    // Rethrown with the same message and inner exception, so callers always
                    // receive RegraDeNegocioException.
                    throw new RegraDeNegocioException(ex.Message, ex.InnerException);
                }
                return retorno;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }
    }
}
