/*
 * Matches items from an incoming order (cases, bound products and prints) to ERP products through
 * the TAB_AurynProdutos mapping table, and writes the ERP price back onto the incoming object.
 * Each check builds a LinqKit predicate and loads the matching rows into the shared AurynProdutos
 * field, replacing its earlier contents. It then takes the first exact match, calls
 * CarregaConfiguracao, and prices the product through VerificaPrecoProduto. Every missing mapping,
 * price table or price is recorded in the shared Logs list rather than thrown.
 * AjustaImpressoesDuplicadas collapses repeated print images into one entry per size, paper type,
 * subtype and border combination, summing their quantities.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using Jalritor.Integracoes.Auryn.Entidades;
using Jalritor.Util.AppPortal;
using Jalritor.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.Repositorio;
using LinqKit;
using System.Data.Entity;
using Jalritor.Util.API;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Integracoes.Auryn
{
    public partial class Integracao
    {
        private void VerificaProdutosAssociadosEstojo(ProdutoLivro produtoLivro)
        {
            // The outer predicate starts as true, so ANDing it with the expanded auxiliary
            // predicate leaves just the auxiliary condition.
            var predicate = PredicateBuilder.True<TAB_AurynProdutos>();

            var predicateAux = PredicateBuilder.True<TAB_AurynProdutos>();
            // This always-false seed makes the following Or equal the case condition alone,
            // because false OR c is c.
            predicateAux = predicateAux.And(x => 1 == 2);

            predicateAux = predicateAux.Or(x => x.CodigoIntegracaoProduto == (int)CodigoIntegracaoProduto.Estojo && x.CodigoIntegracaoModelo == produtoLivro.idModelo && x.CodigoIntegracaoEstojo == produtoLivro.estojo.idEstojo && x.CodigoIntegracaoTamanho == produtoLivro.tamanho.id);

            // Expand inlines the composed expression so that, together with AsExpandable below,
            // Entity Framework can translate it to SQL.
            predicate = predicate.And(predicateAux.Expand());

            // Overwrites the shared AurynProdutos list, so any earlier check's results are lost
            // after this call.
            this.AurynProdutos = db.TAB_AurynProdutos.AsExpandable().Where(predicate).ToList();

            // An empty result means no mapping for this case, model and size; the method logs a
            // key shaped code|model|size and returns, leaving estojo.valorProdutoERP unchanged.
            if (this.AurynProdutos == null || this.AurynProdutos.Count() == 0)
            {
                Logs.Add(new Log
                {
                    Chave = string.Format("{0}|{1}|{2}", (int)CodigoIntegracaoProduto.Estojo, produtoLivro.idModelo, produtoLivro.tamanho.id),
                    Descricao = string.Format("Produto {0} {1} {2} não está associado com o produto do ERP.", "Estojo", produtoLivro.tipo + " - " + produtoLivro.nomeModelo, produtoLivro.tamanho.nome),
                    TipoLog = TipoLog.Produto,
                });

                return;
            }

            // Filters the loaded rows again in memory with the same criteria; if several rows map
            // the same case, the first one returned wins.
            TAB_AurynProdutos produtoAuryn = AurynProdutos.Where(x => x.CodigoIntegracaoProduto == (int)CodigoIntegracaoProduto.Estojo
            && x.CodigoIntegracaoModelo == produtoLivro.idModelo
            && x.CodigoIntegracaoEstojo == produtoLivro.estojo.idEstojo
            && x.CodigoIntegracaoTamanho == produtoLivro.tamanho.id).FirstOrDefault();

            if (produtoAuryn == null)
            {
                // This log key holds only the product code and size, without the model id used in
                // the earlier key.
                Logs.Add(new Log
                {
                    Chave = string.Format("{0}|{1}", (int)CodigoIntegracaoProduto.Estojo, produtoLivro.tamanho.id),
                    Descricao = string.Format("Produto {0} {1} {2} não está associado com o produto do ERP.", "Estojo", produtoLivro.tipo + " - " + produtoLivro.nomeModelo, produtoLivro.tamanho.nome),
                    TipoLog = TipoLog.Produto,
                });

                return;
            }

            // CarregaConfiguracao runs before aurynConf is read on the next lines.
            CarregaConfiguracao();

            decimal valorInformadoPeloCliente = produtoLivro.valorTotal.Decimal();
            // Prices with the price type from aurynConf and the current CodCliente, so a
            // customer-specific price takes precedence over the general list.
            decimal preco = VerificaPrecoProduto(produtoAuryn.CodProdutos.Int(), aurynConf.CodProdutosPrecosTipos, CodCliente);
            // Zero is the sentinel VerificaPrecoProduto returns when neither a customer price nor
            // a product price above zero exists.
            if (preco == 0)
            {
                Logs.Add(new Log
                {
                    Chave = string.Format("{0}", produtoAuryn.CodProdutos),
                    Descricao = string.Format("Produto Cod {0} não possui preço no ERP.", produtoAuryn.CodProdutos),
                    TipoLog = TipoLog.Produto,
                });

                return;
            }

            // The ERP price goes to estojo.valorProdutoERP; the book's own valorTotal is left as
            // received.
            produtoLivro.estojo.valorProdutoERP = preco;
        }

        private void VerificaProdutosAssociadosProduto(Produto produto)
        {
            var predicate = PredicateBuilder.True<TAB_AurynProdutos>();

            var predicateAux = PredicateBuilder.True<TAB_AurynProdutos>();
            predicateAux = predicateAux.And(x => false);

            // Bound products are matched by model and size only, with no case id in the condition.
            predicateAux = predicateAux.Or(x => x.CodigoIntegracaoProduto == (int)CodigoIntegracaoProduto.ProdutoEncadernado &&
                                                x.CodigoIntegracaoModelo == produto.idModelo &&
                                                x.CodigoIntegracaoTamanho == produto.tamanho.id);
            predicate = predicate.And(predicateAux.Expand());

            this.AurynProdutos = db.TAB_AurynProdutos.AsExpandable().Where(predicate).ToList();

            if (this.AurynProdutos == null || AurynProdutos.Count() == 0)
            {
                Logs.Add(new Log
                {
                    Chave = string.Format("{0}|{1}|{2}", (int)CodigoIntegracaoProduto.ProdutoEncadernado, produto.idModelo, produto.tamanho.id),
                    Descricao = string.Format("Produto {0} {1} {2} não está associado com o produto do ERP.", produto.tipo, produto.nomeModelo, produto.tamanho.nome),
                    TipoLog = TipoLog.Produto,
                });

                return;
            }

            // Re-selects the first in-memory row with the same model and size criteria used by the
            // query.
            TAB_AurynProdutos produtoAuryn = AurynProdutos.Where(x => x.CodigoIntegracaoProduto == (int)CodigoIntegracaoProduto.ProdutoEncadernado
            && x.CodigoIntegracaoModelo == produto.idModelo
            && x.CodigoIntegracaoTamanho == produto.tamanho.id).FirstOrDefault();

            if (produtoAuryn == null)
            {
                Logs.Add(new Log
                {
                    Chave = string.Format("{0}|{1}|{2}", (int)CodigoIntegracaoProduto.ProdutoEncadernado, produto.idModelo, produto.tamanho.id),
                    Descricao = string.Format("Produto {0} {1} {2} não está associado com o produto do ERP.", produto.tipo, produto.nomeModelo, produto.tamanho.nome),
                    TipoLog = TipoLog.Produto,
                });

                return;
            }

            CarregaConfiguracao();

            decimal valorInformadoPeloCliente = produto.valorTotal.Decimal();
            decimal preco = VerificaPrecoProduto(produtoAuryn.CodProdutos.Int(), aurynConf.CodProdutosPrecosTipos, CodCliente);
            if (preco == 0)
            {
                Logs.Add(new Log
                {
                    Chave = string.Format("{0}", produtoAuryn.CodProdutos),
                    Descricao = string.Format("Produto Cod {0} não possui preço no ERP.", produtoAuryn.CodProdutos),
                    TipoLog = TipoLog.Produto,
                });

                return;
            }

            // Replaces the received total with the ERP price as text, swapping any period for a
            // comma, so 12.50 is stored as "12,50".
            produto.valorTotal = preco.ToString().Replace(".", ",");
        }

        private void VerificaProdutosAssociadosImpressao(List<Imagens> imagens, string tabelaPreco)
        {
            foreach (Imagens imagem in imagens)
            {
                // An image without size, paper type or subtype stops the whole loop with return,
                // so later images in the list are not priced at all.
                if (imagem.tamanho == null || imagem.tipoPapel == null || imagem.subtipoPapel == null)
                {
                    Logs.Add(new Log
                    {
                        Descricao = string.Format("Produto não foi encontrado, não foi possível realizar a integração."),
                        TipoLog = TipoLog.Produto,
                    });

                    return;
                }

                var predicate = PredicateBuilder.True<TAB_AurynProdutos>();

                var predicateAux = PredicateBuilder.True<TAB_AurynProdutos>();
                predicateAux = predicateAux.And(x => false);

                // Print mappings are keyed by size, paper type and paper subtype; the border flag
                // plays no part in the match.
                predicateAux = predicateAux.Or(x => x.CodigoIntegracaoProduto == (int)CodigoIntegracaoProduto.ProdutoImpressao &&
                                            x.CodigoIntegracaoTamanho == imagem.tamanho.id &&
                                            x.CodIntegracaoTipoPapel == imagem.tipoPapel.id &&
                                            x.CodIntegracaoSubtipoPapel == imagem.subtipoPapel.id);
                predicate = predicate.And(predicateAux.Expand());

                this.AurynProdutos = db.TAB_AurynProdutos.AsExpandable().Where(predicate).ToList();

                if (this.AurynProdutos == null || AurynProdutos.Count() == 0)
                {
                    Logs.Add(new Log
                    {
                        Chave = string.Format("{0}|{1}|{2}|{3}", (int)CodigoIntegracaoProduto.ProdutoImpressao, imagem.tamanho.id, imagem.tipoPapel.id, imagem.subtipoPapel.id),
                        Descricao = string.Format("Produto {0} {1} {2} {3} não está associado com o produto do ERP.", "IMPRESSAO", imagem.tamanho.nome, imagem.tipoPapel.nome, imagem.subtipoPapel.nome),
                        TipoLog = TipoLog.Produto,
                    });

                    // Unlike the null check above, a missing mapping only skips this image and the
                    // loop moves on.
                    continue;
                }

                TAB_AurynProdutos produtoAuryn = AurynProdutos.Where(x => x.CodigoIntegracaoProduto == (int)CodigoIntegracaoProduto.ProdutoImpressao
                && x.CodigoIntegracaoTamanho == imagem.tamanho.id
                && x.CodIntegracaoTipoPapel == imagem.tipoPapel.id
                && x.CodIntegracaoSubtipoPapel == imagem.subtipoPapel.id).FirstOrDefault();

                if (produtoAuryn == null)
                {
                    Logs.Add(new Log
                    {
                        Chave = string.Format("{0}|{1}|{2}|{3}", (int)CodigoIntegracaoProduto.ProdutoImpressao, imagem.tamanho.id, imagem.tipoPapel.id, imagem.subtipoPapel.id),
                        Descricao = string.Format("Produto {0} {1} {2} {3} não está associado com o produto do ERP.", "IMPRESSAO", imagem.tamanho.nome, imagem.tipoPapel.nome, imagem.subtipoPapel.nome),
                        TipoLog = TipoLog.Produto,
                    });

                    continue;
                }

                CarregaConfiguracao();

                // Resolves the price type from the tabelaPreco name; FirstOrDefault on an int
                // gives 0 when no row matches.
                int codProdutosPrecoTipo = db.TAB_AurynTabelasPrecos.Where(conf => conf.TabelaPrecoAuryn == tabelaPreco).Select(conf => conf.CodProdutosPrecosTipos).FirstOrDefault();

                // An unconfigured price table is logged, but execution continues to the price
                // lookup with price type 0.
                if (codProdutosPrecoTipo == 0)
                {
                    Logs.Add(new Log
                    {
                        Chave = string.Format("{0}|{1}|{2}|{3}", (int)CodigoIntegracaoProduto.ProdutoImpressao, imagem.tamanho.id, imagem.tipoPapel.id, imagem.subtipoPapel.id),
                        Descricao = string.Format("Tabela de preço {0} não configurada no ERP.", tabelaPreco),
                        TipoLog = TipoLog.Produto,
                    });
                }

                // Unlike the case and bound-product checks, prints take their price type from the
                // named price table rather than from aurynConf.
                decimal preco = VerificaPrecoProduto(produtoAuryn.CodProdutos.Int(), codProdutosPrecoTipo, CodCliente);
                if (preco == 0)
                {
                    Logs.Add(new Log
                    {
                        Chave = string.Format("{0}|{1}|{2}|{3}", (int)CodigoIntegracaoProduto.ProdutoImpressao, imagem.tamanho.id, imagem.tipoPapel.id, imagem.subtipoPapel.id),
                        Descricao = string.Format("Produto Cod {0} não possui preço no ERP.", produtoAuryn.CodProdutos),
                        TipoLog = TipoLog.Produto,
                    });

                    continue;
                }

                // Only images that pass every check get valor set; skipped images keep whatever
                // value they arrived with.
                imagem.valor = preco;
            }
        }

        /// <summary>
        /// Retorna o preço do produto para o cliente (quando informado) no tipo de preço informado. Caso não exista preço para o cliente,
        /// retorna o preço do cadastro de produtos para o tipo informado. Caso não exista preço, retornara o valor zero.
        /// </summary>
        private decimal VerificaPrecoProduto(int codProduto, int codProdutosPrecoTipo, int codCliente)
        {
            TAB_ClientesProdutosPrecos preco = null;
            decimal valorAuxiliar = 0;

            // The customer price is queried only for a positive customer code; with 0 or less the
            // lookup goes straight to the product price list.
            if (codCliente > 0)
                preco = new Dominio.RegrasDeNegocio.Produto.Preco(db).RetornaPrecoCliente(codProduto, codProdutosPrecoTipo, codCliente);

            // A customer price of zero or less counts as absent, so the general price below is
            // used instead.
            if (preco != null && preco.Preco > 0)
                valorAuxiliar = preco.Preco.Decimal();

            // Fallback to the product price for the same price type; for example, no customer row
            // and a list price of 30 returns 30.
            if (valorAuxiliar == 0)
            {
                TAB_ProdutosPrecos precoProduto = new Dominio.RegrasDeNegocio.Produto.Preco(db).RetornaPreco(codProduto.Int(), codProdutosPrecoTipo.Int());

                if (precoProduto != null && precoProduto.Preco.Decimal() > 0)
                {
                    valorAuxiliar = precoProduto.Preco.Decimal();
                }
            }

            return valorAuxiliar;

        }

        /// <summary>
        /// Returns one ProdutoImpressao per distinct size, paper type, subtype and border
        /// combination, each holding a single image. Header fields such as valorTotal and descontos
        /// are copied from the first order that contained the combination. For example, two orders
        /// each holding a bordered image with the same size and papers, with quantities 3 and 5,
        /// become one entry with quantity 8 and both observations joined.
        /// </summary>
        private List<ProdutoImpressao> AjustaImpressoesDuplicadas(List<ProdutoImpressao> listaProdutoImpressao)
        {
            List<ProdutoImpressao> impressoesAjustadas = new List<ProdutoImpressao>();

            // Holds the first image seen for each combination, the same object stored in the
            // output entry, so lookups here mirror the output.
            List<Imagens> impressoesAjustadasAuxiliar = new List<Imagens>();

            foreach (ProdutoImpressao proImpressao in listaProdutoImpressao)
            {
                foreach (Imagens imagem in proImpressao.imagens)
                {
                    // Compares by nested ids, so two images with equal ids but different objects
                    // still merge.
                    var imagemAjustada = impressoesAjustadasAuxiliar.Where(x => x.tamanho.id == imagem.tamanho.id &&
                                                                                x.tipoPapel.id == imagem.tipoPapel.id &&
                                                                                x.subtipoPapel.id == imagem.subtipoPapel.id &&
                                                                                x.temBorda == imagem.temBorda).FirstOrDefault();

                    if (imagemAjustada == null)
                    {
                        // Every new combination gets its own ProdutoImpressao, even when several
                        // images come from the same input order.
                        ProdutoImpressao proImpressaoAjustado = new ProdutoImpressao();

                        proImpressaoAjustado.idProjeto = proImpressao.idProjeto;
                        proImpressaoAjustado.tipo = proImpressao.tipo;
                        proImpressaoAjustado.dispositivo = proImpressao.dispositivo;
                        proImpressaoAjustado.modulo = proImpressao.modulo;
                        proImpressaoAjustado.descontos = proImpressao.descontos;
                        proImpressaoAjustado.valorTotal = proImpressao.valorTotal;
                        proImpressaoAjustado.observacoes = proImpressao.observacoes;
                        // The input image object itself is reused, so the quantity increments
                        // below also change the caller's original Imagens.
                        proImpressaoAjustado.imagens.Add(imagem);

                        impressoesAjustadas.Add(proImpressaoAjustado);
                        impressoesAjustadasAuxiliar.Add(imagem);
                    }
                    else
                    {
                        // Searches the output entries for the one holding this combination, so the
                        // matching stored image can be updated.
                        foreach (ProdutoImpressao produtoImpressaoAux in impressoesAjustadas)
                        {
                            Imagens imagemAuxiliar = produtoImpressaoAux.imagens.Where(x => x.tamanho.id == imagem.tamanho.id &&
                                                                                                                x.tipoPapel.id == imagem.tipoPapel.id &&
                                                                                                                x.subtipoPapel.id == imagem.subtipoPapel.id &&
                                                                                                                x.temBorda == imagem.temBorda).FirstOrDefault();

                            if (imagemAuxiliar != null)
                            {
                                imagemAuxiliar.quantidade = imagemAuxiliar.quantidade + imagem.quantidade;

                                // Appends the current order's observations after the existing
                                // text, separated by "\n\r".
                                produtoImpressaoAux.observacoes = string.Format("{0}\n\r{1}", produtoImpressaoAux.observacoes, proImpressao.observacoes);
                                // Each combination lives in exactly one output entry, so the
                                // search stops after the first hit.
                                break;
                            }
                        }
                    }
                }
            }

            return impressoesAjustadas;
        }
    }
}
