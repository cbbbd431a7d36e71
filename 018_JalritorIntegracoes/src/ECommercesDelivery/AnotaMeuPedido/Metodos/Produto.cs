/*
 * Keeps product data in step with the AnotaMeuPedido web service. Each public operation builds a
 * JSON body holding the configured API key and posts it to an endpoint under the configured
 * WebService address. It reads back a ProdutoResponse and turns sucesso set to false into a
 * RegraDeNegocioException whose text is the joined error list. A WebException or
 * RegraDeNegocioException raised inside is handed to AnotaMeuPedidoHelper.TrataErro. Integrar
 * saves a product and writes back its integration code, Associar links codes, and RetornaProdutos
 * reads products and, for ERP360, loads optionals through ProdutoOpcional.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Metodos
{
    internal class Produto
    {
        /// <summary>
        /// Supplies the service address, the API key, the integration system that switches the code
        /// choices below, and whether product text is sent.
        /// </summary>
        private ECommerceDeliveryConfiguracao _configuracao;
        public Produto(ECommerceDeliveryConfiguracao configuracao)
        {
            _configuracao = configuracao;
        }

        /// <summary>
        /// Changes and returns the same instance; CodigoProdutoIntegracao is overwritten only after
        /// a successful reply.
        /// </summary>
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            try
            {
                string json = MontaJsonCadastrarAtualizarProduto(produto);
                Model.ProdutoResponse response = PostSalvarProduto(json);

                // This is thrown inside the try so the helper below handles it like a network
                // error. Errors a and b give the message a,b.
                if (!response.sucesso)
                    throw new RegraDeNegocioException(string.Join(",", response.erros));

                // The returned entry is found by matching cod_sinc to the code that was sent. For
                // _1Clic the service id is stored, otherwise cod_sinc itself. If no entry matches,
                // Find returns null and reading id or cod_sinc throws.
                if (_configuracao.SistemaIntegracao == ECommercesConversorEntidades.Enumerados.SistemaIntegracao._1Clic)
                    produto.CodigoProdutoIntegracao = response.dados.Find(x => x.cod_sinc.Int() == produto.CodProduto).id.ToString();
                else if (_configuracao.SistemaIntegracao == ECommercesConversorEntidades.Enumerados.SistemaIntegracao._ERP360 && !string.IsNullOrWhiteSpace(produto.CodigoProdutoIntegracao))
                    produto.CodigoProdutoIntegracao = response.dados.Find(x => x.cod_sinc == produto.CodigoProdutoIntegracao.ToString()).cod_sinc;
                else
                    produto.CodigoProdutoIntegracao = response.dados.Find(x => x.cod_sinc.Int() == produto.CodProduto).cod_sinc;
            }
            catch (System.Net.WebException ex)
            {
                AnotaMeuPedidoHelper.TrataErro(ex);
            }
            catch (RegraDeNegocioException ex)
            {
                AnotaMeuPedidoHelper.TrataErro(ex);
            }

            return produto;
        }

        /// <summary>
        /// Follows the same post, check and handle steps as Integrar, against the link endpoint,
        /// and writes nothing back to produto.
        /// </summary>
        public void Associar(Entidades.Produto produto)
        {
            try
            {
                string json = MontaJsonAssociarProduto(produto);
                Model.ProdutoResponse response = PostVincularProduto(json);

                if (!response.sucesso)
                    throw new RegraDeNegocioException(string.Join(",", response.erros));
            }
            catch (System.Net.WebException ex)
            {
                AnotaMeuPedidoHelper.TrataErro(ex);
            }
            catch (RegraDeNegocioException ex)
            {
                AnotaMeuPedidoHelper.TrataErro(ex);
            }
        }

        public List<Entidades.ProdutoIntegrado> RetornaProdutos(ProdutoIntegradoFiltros filtros)
        {
            // The list starts empty, so if a handled error does not rethrow, callers get an empty
            // list rather than null.
            List<Entidades.ProdutoIntegrado> listaProdutos = new List<Entidades.ProdutoIntegrado>();

            try
            {
                string json = MontaJsonConsultarProduto(filtros);
                Model.ProdutoResponse response = PostConsultarProdutos(json);

                if (!response.sucesso)
                    throw new RegraDeNegocioException(string.Join(",", response.erros));

                // The service id becomes CodProduto as text, and cod_sinc becomes the integration
                // code. Price and discount are converted with the Decimal() extension.
                listaProdutos = response.dados.Select(prod => new Entidades.ProdutoIntegrado
                {
                    CodProduto = prod.id.String()
                    ,
                    CodigoProdutoIntegracao = prod.cod_sinc
                    ,
                    Nome = prod.nome
                    ,
                    Descricao = prod.descricao
                    ,
                    CodUnidadeMedida = prod.id_uni_med
                    ,
                    PrecoUnitario = prod.preco_uni.Decimal()
                    ,
                    Desconto = prod.desconto.Decimal()
                    ,
                    CodProdutoGrupo = prod.id_sub_grupo
                    ,
                    Ativo = prod.ativo
                    ,
                    CodTamanho = prod.id_tamanho
                    ,
                    QuantidadeSabores = prod.sabores
                }).ToList();

                // Paging is applied here, locally, and only for ERP360. Other systems get the
                // whole reply with no optionals loaded.
                if (_configuracao.SistemaIntegracao == ECommercesConversorEntidades.Enumerados.SistemaIntegracao._ERP360)
                {
                    // Zero means one page holding everything, and the caller's filtros object is
                    // changed to that count. With 25 products, page 0 then covers all 25 and page
                    // 1 skips every one.
                    if (filtros.RegistrosPorPagina == 0)
                        filtros.RegistrosPorPagina = listaProdutos.Count;

                    // PaginaCorrente is zero-based: with 25 products, page 1 and 10 per page skip
                    // 10 and take products 11 to 20. The page only limits which products get
                    // optionals; the method still returns the full list.
                    List<Entidades.ProdutoIntegrado> listaFiltradaProdutos = listaProdutos.Skip(filtros.PaginaCorrente * filtros.RegistrosPorPagina).Take(filtros.RegistrosPorPagina).ToList();

                    foreach (Entidades.ProdutoIntegrado prodI in listaProdutos)
                    {
                        // Matching is by integration code, so a product off the page that shares a
                        // code with one on it also gets its optionals. Each match costs one more
                        // service call.
                        if (listaFiltradaProdutos.Any(x => x.CodigoProdutoIntegracao == prodI.CodigoProdutoIntegracao))
                            prodI.ProdutosOpcionais = new ProdutoOpcional(_configuracao).RetornaOpcionais(prodI.CodigoProdutoIntegracao);
                    }
                }
            }
            catch (System.Net.WebException ex)
            {
                AnotaMeuPedidoHelper.TrataErro(ex);
            }
            catch (RegraDeNegocioException ex)
            {
                AnotaMeuPedidoHelper.TrataErro(ex);
            }

            return listaProdutos;
        }

        #region private

        /// <summary>
        /// cod_sinc is the local product code, or for ERP360 the existing integration code when one
        /// is set. That is the same value Integrar later matches in the reply.
        /// </summary>
        private string MontaJsonCadastrarAtualizarProduto(Entidades.Produto produto)
        {
            Model.SalvarProdutoRequest request = new Model.SalvarProdutoRequest();

            string codProduto = produto.CodProduto.ToString();

            if (_configuracao.SistemaIntegracao == ECommercesConversorEntidades.Enumerados.SistemaIntegracao._ERP360 && !string.IsNullOrWhiteSpace(produto.CodigoProdutoIntegracao))
                codProduto = produto.CodigoProdutoIntegracao.ToString();

            request.chave_api = _configuracao.ChaveAPIAnotaMeuPedido;
            // Numbers are sent as text with commas turned into dots, so a value rendered as 12,50
            // goes out as 12.50. tamanho stays null unless QuantidadeMaximaSabores is above zero,
            // and its cod_sinc is the local CodProduto even for ERP360. The descricao fields are
            // empty unless EnviarTextoProduto is set.
            request.dados.Add(new Model.SalvarDadosProdutoRequest()
            {
                cod_sinc = codProduto
                ,
                nome = produto.Descricao
                ,
                descricao = _configuracao.EnviarTextoProduto ? produto.Observacoes : string.Empty
                ,
                unidade = new Model.Unidade()
                {
                    cod_sinc = produto.CodUnidadeMedida.ToString()
                    ,
                    descricao = produto.DescricaoUnidadeMedida
                    ,
                    sigla = produto.SiglaUnidadeMedida
                }
                ,
                preco_uni = produto.ValorUnitario.ToString().Replace(",", ".")
                ,
                desconto = produto.Desconto.ToString().Replace(",", ".")
                ,
                cod_sinc_subgrupo = produto.CodProdutoGrupo.ToString()
                ,
                ativo = produto.Ativo.ToString()
                ,
                tamanho = produto.QuantidadeMaximaSabores.Int() <= 0 ? null : new Model.Tamanho()
                {
                    cod_sinc = produto.CodProduto.ToString()
                    ,
                    descricao = _configuracao.EnviarTextoProduto ? produto.Observacoes : string.Empty
                    ,
                    sabores = produto.QuantidadeMaximaSabores.ToString()
                    ,
                    ativo = produto.Ativo.ToString()
                }
            });

            return JsonHelper.SerializeObject(request);
        }

        private string MontaJsonAssociarProduto(Entidades.Produto produto)
        {
            Model.AssociarProdutoRequest request = new Model.AssociarProdutoRequest();

            request.chave_api = _configuracao.ChaveAPIAnotaMeuPedido;
            // A missing or blank integration code is sent as an empty string; id_amp carries the
            // local product code.
            request.dados.Add(new Model.AssociarDadosRequest()
            {
                cod_sinc = !string.IsNullOrWhiteSpace(produto.CodigoProdutoIntegracao) ? produto.CodigoProdutoIntegracao.ToString() : ""
                ,
                id_amp = produto.CodProduto
            });

            return JsonHelper.SerializeObject(request);
        }

        /// <summary>
        /// Only description, route and subgroup are sent. The paging values in filtros stay local
        /// and are used in RetornaProdutos.
        /// </summary>
        private string MontaJsonConsultarProduto(ProdutoIntegradoFiltros filtros)
        {
            Model.ConsultarProdutoRequest request = new Model.ConsultarProdutoRequest();

            request.chave_api = _configuracao.ChaveAPIAnotaMeuPedido;
            request.pesquisa.descricao = filtros.Descricao;
            request.pesquisa.rota = filtros.Rota;
            request.pesquisa.subgrupo_cod_sinc = filtros.CodProdutoGrupo.ToString();

            return JsonHelper.SerializeObject(request);
        }

        private Model.ProdutoResponse PostSalvarProduto(string json)
        {
            // Each call makes a new Comunicacao from the base address and the endpoint path, and
            // deserializes its string result straight into ProdutoResponse. The other two posts
            // differ only in path.
            Comunicacao com = new Comunicacao(_configuracao.WebService, "/salvarProduto");
            string strResponse = com.PostJsonAsync(json);

            return JsonHelper.DeserializeObject<Model.ProdutoResponse>(strResponse);
        }

        private Model.ProdutoResponse PostVincularProduto(string json)
        {
            Comunicacao com = new Comunicacao(_configuracao.WebService, "/vincularProduto");
            string strResponse = com.PostJsonAsync(json);

            return JsonHelper.DeserializeObject<Model.ProdutoResponse>(strResponse);
        }

        private Model.ProdutoResponse PostConsultarProdutos(string json)
        {
            Comunicacao com = new Comunicacao(_configuracao.WebService, "/consultarProdutos");
            string strResponse = com.PostJsonAsync(json);

            return JsonHelper.DeserializeObject<Model.ProdutoResponse>(strResponse);
        }
        #endregion
    }
}
