/*
 * Sends product groups to the AnotaMeuPedido web service and reads them back. Integrar maps a
 * local group into a save request and posts it to "/salvarSubgrupo". RetornaProdutoGrupo posts a
 * search by description to "/consultarGrupos" and turns the active results back into local groups.
 * Both requests carry the API key and base address from the ECommerceDeliveryConfiguracao passed
 * to the constructor. Failures from either call, whether transport errors or a reply with sucesso
 * false, go to AnotaMeuPedidoHelper.TrataErro.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;
using System.Net;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Metodos
{
    class ProdutoGrupo
    {
        /// <summary>
        /// Supplies the API key and web service base address for every request this class builds.
        /// </summary>
        ECommerceDeliveryConfiguracao _configuracao;

        public ProdutoGrupo(ECommerceDeliveryConfiguracao configuracao)
        {
            _configuracao = configuracao;
        }

        #region Metodos Publicos
        /// <summary>
        /// Builds the JSON, posts it, and turns a reply with sucesso false into a
        /// RegraDeNegocioException that joins the service's error messages with commas.
        /// </summary>
        public void Integrar(Entidades.ProdutoGrupo produtoGrupo)
        {
            try
            {
                var json = MontaJsonCadastrarAtualizarProdutoGrupo(produtoGrupo);

                SalvarProdutoGrupoResponse resultado = PostSalvarSubGrupo(json);

                if (!resultado.sucesso)
                    throw new RegraDeNegocioException(string.Join(",", resultado.erros));
            }
            catch (WebException exWeb)
            {
                // Exceptions from the post and the error reply from the sucesso check all end up
                // in TrataErro; nothing is returned to the caller either way.
                AnotaMeuPedidoHelper.TrataErro(exWeb);
            }
            catch (RequestException exRequest)
            {
                AnotaMeuPedidoHelper.TrataErro(exRequest);
            }
            catch (RegraDeNegocioException exReq)
            {
                AnotaMeuPedidoHelper.TrataErro(exReq);
            }
        }

        /// <summary>
        /// Returns an empty list when the call fails and TrataErro returns, because the list is
        /// only replaced after a successful reply.
        /// </summary>
        public List<Entidades.ProdutoGrupo> RetornaProdutoGrupo(string descricao)
        {
            List<Entidades.ProdutoGrupo> listaProdOpcGrupo = new List<Entidades.ProdutoGrupo>();

            try
            {
                var request = MontaJsonConsultarGrupos(descricao);

                var grupoResponse = PostConsultarGrupos(request);

                if (!grupoResponse.sucesso)
                    throw new RegraDeNegocioException(string.Join(",", grupoResponse.erros.ToArray()));

                // Inactive groups are dropped. The service's rota field is read back into
                // CodigoProdutoGrupoPaiIntegracao, mirroring how Integrar sends the parent code.
                listaProdOpcGrupo = grupoResponse.dados.Where(grup => grup.ativo == true).Select(grup => new Entidades.ProdutoGrupo
                {
                    Cod = grup.id,
                    Descricao = grup.descricao,
                    Ativo = grup.ativo,
                    Icone = grup.icone,
                    CodigoProdutoGrupoPaiIntegracao = grup.rota,
                    Ordem = grup.ordem
                }).ToList();
            }
            catch (WebException exWeb)
            {
                AnotaMeuPedidoHelper.TrataErro(exWeb);
            }
            catch (RequestException exRequest)
            {
                AnotaMeuPedidoHelper.TrataErro(exRequest);
            }
            catch (RegraDeNegocioException exReq)
            {
                AnotaMeuPedidoHelper.TrataErro(exReq);
            }

            return listaProdOpcGrupo;
        }

        #endregion

        #region Metodos Privados

        /// <summary>
        /// Wraps the single group in the request's dados collection. Numeric and flag fields are
        /// sent as strings, and the parent group's integration code goes out as rota.
        /// </summary>
        private string MontaJsonCadastrarAtualizarProdutoGrupo(Entidades.ProdutoGrupo produtoGrupo)
        {
            SalvarProdutoGrupoRequest request = new SalvarProdutoGrupoRequest();
            request.chave_api = _configuracao.ChaveAPIAnotaMeuPedido;
            request.dados.Add(new SalvarDadosProdutoGrupoRequest
            {
                cod_sinc = produtoGrupo.Cod.ToString(),
                ativo = produtoGrupo.Ativo.ToString(),
                descricao = produtoGrupo.Descricao,
                ordem = produtoGrupo.Ordem.ToString(),
                rota = produtoGrupo.CodigoProdutoGrupoPaiIntegracao
            });

            return JsonHelper.SerializeObject(request);
        }

        /// <summary>
        /// The search filters only by descricao, so any further narrowing is the caller's job.
        /// </summary>
        private string MontaJsonConsultarGrupos(string descricao)
        {
            ConsultarProdutoGrupoRequest request = new ConsultarProdutoGrupoRequest();
            request.chave_api = _configuracao.ChaveAPIAnotaMeuPedido;
            request.pesquisa.descricao = descricao;

            return JsonHelper.SerializeObject(request);
        }
        #endregion
        #region Requests

        /// <summary>
        /// Deserializes the raw response body straight into the save response, whose sucesso and
        /// erros fields Integrar checks.
        /// </summary>
        private SalvarProdutoGrupoResponse PostSalvarSubGrupo(string json)
        {
            Comunicacao comunicacao = new Comunicacao(_configuracao.WebService, "/salvarSubgrupo", "");
            string resultado = comunicacao.PostJsonAsync(json, null);
            return JsonHelper.DeserializeObject<SalvarProdutoGrupoResponse>(resultado);
        }

        /// <summary>
        /// Same pattern as the save call, but against the group search endpoint.
        /// </summary>
        private ConsultarProdutoGrupoResponse PostConsultarGrupos(string json)
        {
            Comunicacao comunicacao = new Comunicacao(_configuracao.WebService, "/consultarGrupos", "");
            string resultado = comunicacao.PostJsonAsync(json, null);
            return JsonHelper.DeserializeObject<ConsultarProdutoGrupoResponse>(resultado);
        }
        #endregion
    }
}
