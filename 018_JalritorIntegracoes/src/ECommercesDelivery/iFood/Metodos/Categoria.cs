/*
 * Syncs product groups with a platform catalog API as categories of a given catalog. Integrar
 * chooses create, update or delete from the group's flags. Each path builds a Model.Category,
 * serializes it to JSON with null fields omitted, and sends it through Comunicacao with the stored
 * token as the bearer header. Every URL joins the configured WebService base, MerchantIDiFood and
 * the parent catalog code. Errors inside each operation are passed to iFoodHelper.TrataErro.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Integracoes.ECommercesDelivery.Excecao;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using Jalritor.Util.API;
using Evvavex.Util;

namespace Jalritor.Integracoes.ECommercesDelivery.iFood.Metodos
{
    internal class Categoria
    {
        /// <summary>
        /// Set once by the constructor; it supplies the base address, the merchant id and the
        /// bearer token for every request.
        /// </summary>
        private ECommerceDeliveryConfiguracao _configuracao;

        public Categoria(ECommerceDeliveryConfiguracao configuracao)
        {
            _configuracao = configuracao;
        }
        /// <summary>
        /// Exactly one branch runs. A blank integration code without Excluir means the group is not
        /// yet on the platform, so it is created; a code without Excluir means update; Excluir
        /// means delete whatever the code. Example: a code of "" with Excluir false goes to
        /// Cadastrar.
        /// </summary>
        public void Integrar(ProdutoGrupo produtoGrupo)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(produtoGrupo.CodigoProdutoGrupoIntegracao) && !produtoGrupo.Excluir)
                {
                    Cadastrar(produtoGrupo);
                }
                else if (!string.IsNullOrWhiteSpace(produtoGrupo.CodigoProdutoGrupoIntegracao) && !produtoGrupo.Excluir)
                {
                    Atualizar(produtoGrupo);
                }
                else if (produtoGrupo.Excluir)
                {
                    Deletar(produtoGrupo);
                }
            }
            catch (TokenException e)
            {
                throw new TokenException(e.Message, e);
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException e)
            {
                throw new Util.UI.Mensagens.Exception.RegraDeNegocioException(e.Message);
            }
        }
        /// <summary>
        /// Posts under the parent catalog code and stores the returned id on the caller's object,
        /// so a later Integrar call on the same group takes the update path.
        /// </summary>
        private void Cadastrar(ProdutoGrupo produtoGrupo)
        {
            try
            {
                string jsonBody = MontaJsonCadastrarCategoria(produtoGrupo);

                Model.Category resposta = Post(produtoGrupo.CodigoProdutoGrupoPaiIntegracao, jsonBody);

                produtoGrupo.CodigoProdutoGrupoIntegracao = resposta.id;
            }
            catch (WebException exc)
            {
                iFoodHelper.TrataErro(exc);
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException e)
            {
                iFoodHelper.TrataErro(e.Message, "");
            }
            catch (System.Exception exc)
            {
                iFoodHelper.TrataErro(exc.Message, "");
            }
        }
        /// <summary>
        /// Patches the category at catalogs/{parent}/categories/{code}; Patch deserializes the
        /// response, but this method ignores it.
        /// </summary>
        private void Atualizar(ProdutoGrupo produtoGrupo)
        {
            try
            {
                string jsonBody = MontaJsonAtualizarCategoria(produtoGrupo);

                Patch(produtoGrupo.CodigoProdutoGrupoPaiIntegracao, produtoGrupo.CodigoProdutoGrupoIntegracao, jsonBody);
            }
            catch (WebException exc)
            {
                iFoodHelper.TrataErro(exc);
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException e)
            {
                iFoodHelper.TrataErro(e.Message, "");
            }
            catch (System.Exception exc)
            {
                iFoodHelper.TrataErro(exc.Message, "");
            }
        }
        /// <summary>
        /// Deletes the category identified by the parent catalog code and the group's integration
        /// code; the group object itself is left unchanged.
        /// </summary>
        private void Deletar(ProdutoGrupo produtoGrupo)
        {
            try
            {
                Delete(produtoGrupo.CodigoProdutoGrupoPaiIntegracao, produtoGrupo.CodigoProdutoGrupoIntegracao);
            }
            catch (WebException exc)
            {
                iFoodHelper.TrataErro(exc);
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException e)
            {
                iFoodHelper.TrataErro(e.Message, "");
            }
            catch (System.Exception exc)
            {
                iFoodHelper.TrataErro(exc.Message, "");
            }
        }
        /// <summary>
        /// Keeps only categories whose status equals AVAILABLE, ignoring case, and maps them back
        /// to ProdutoGrupo; the list stays empty when Get yields null.
        /// </summary>
        public List<ProdutoGrupo> Consultar(string codigoProdutoGrupoPaiIntegracao)
        {
            List<ProdutoGrupo> produtoGrupos = new List<ProdutoGrupo>();
            try
            {
                List<Model.Category> grupos = Get(codigoProdutoGrupoPaiIntegracao);

                if (grupos != null)
                {
                    produtoGrupos = grupos
                        .Where(grup => grup.status.Equals("AVAILABLE", System.StringComparison.OrdinalIgnoreCase))
                        .Select(grup => new ProdutoGrupo
                        {
                            Cod = ConversorHelper.Int(grup.externalCode),
                            Descricao = grup.name,
                            Ativo = grup.status.Equals("AVAILABLE", System.StringComparison.OrdinalIgnoreCase),
                            Ordem = 0
                        })
                        .ToList();
                }
            }
            catch (WebException exc)
            {
                iFoodHelper.TrataErro(exc);
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException e)
            {
                iFoodHelper.TrataErro(e.Message, "");
            }
            catch (System.Exception exc)
            {
                iFoodHelper.TrataErro(exc.Message, "");
            }
            return produtoGrupos;
        }
        /// <summary>
        /// Builds the create body: the description passed through TextoHelper.Substring with start
        /// 0 and length 100, Cod as externalCode, Ativo mapped to AVAILABLE or UNAVAILABLE (false
        /// gives "UNAVAILABLE"), Ordem as index, and template set to DEFAULT.
        /// </summary>
        private string MontaJsonCadastrarCategoria(ProdutoGrupo produtoGrupo)
        {
            Model.Category categoria = new Model.Category();

            categoria.name = TextoHelper.Substring(produtoGrupo.Descricao, 0, 100);
            categoria.externalCode = produtoGrupo.Cod.ToString();
            categoria.status = produtoGrupo.Ativo ? "AVAILABLE" : "UNAVAILABLE";
            categoria.index = produtoGrupo.Ordem;
            categoria.template = "DEFAULT";

            return JsonHelper.SerializeObject(categoria, Newtonsoft.Json.NullValueHandling.Ignore);
        }
        /// <summary>
        /// Same fields as the create body except template, which is assigned only when creating.
        /// </summary>
        private string MontaJsonAtualizarCategoria(ProdutoGrupo produtoGrupo)
        {
            Model.Category category = new Model.Category();

            category.name = TextoHelper.Substring(produtoGrupo.Descricao, 0, 100);
            category.externalCode = produtoGrupo.Cod.ToString();
            category.status = produtoGrupo.Ativo ? "AVAILABLE" : "UNAVAILABLE";
            category.index = produtoGrupo.Ordem;
            return JsonHelper.SerializeObject(category, Newtonsoft.Json.NullValueHandling.Ignore);
        }
        /// <summary>
        /// GET on the catalog's categories collection; the returned body string is deserialized as
        /// a list.
        /// </summary>
        private List<Model.Category> Get(string catalogId)
        {
            string result = new Comunicacao(_configuracao.WebService, $"/catalog/v1.0/merchants/{_configuracao.MerchantIDiFood}/catalogs/{catalogId}/categories", null)
                .asAuthenticationHeaderBaerer(_configuracao.TokenAcessoiFood)
                .GetAsync();

            return JsonHelper.DeserializeObjectList<Model.Category>(result);
        }
        /// <summary>
        /// POSTs to the same collection URL that Get uses and deserializes the created category,
        /// whose id Cadastrar keeps.
        /// </summary>
        private Model.Category Post(string catalogId, string json)
        {
            string result = new Comunicacao(_configuracao.WebService, $"/catalog/v1.0/merchants/{_configuracao.MerchantIDiFood}/catalogs/{catalogId}/categories", null)
                .asAuthenticationHeaderBaerer(_configuracao.TokenAcessoiFood)
                .PostJsonAsync(json);

            return JsonHelper.DeserializeObject<Model.Category>(result);
        }
        /// <summary>
        /// Addresses a single category by appending its id to the collection path.
        /// </summary>
        private Model.Category Patch(string catalogId, string categoryId, string json)
        {
            string result = new Comunicacao(_configuracao.WebService, $"/catalog/v1.0/merchants/{_configuracao.MerchantIDiFood}/catalogs/{catalogId}/categories/{categoryId}", null)
                .asAuthenticationHeaderBaerer(_configuracao.TokenAcessoiFood)
                .PatchJsonAsync(json);

            return JsonHelper.DeserializeObject<Model.Category>(result);
        }
        /// <summary>
        /// Returns nothing, so only an exception raised by the call reaches the handlers in
        /// Deletar.
        /// </summary>
        private void Delete(string catalogId, string categoryId)
        {
            new Comunicacao(_configuracao.WebService, $"/catalog/v1.0/merchants/{_configuracao.MerchantIDiFood}/catalogs/{catalogId}/categories/{categoryId}", null)
                .asAuthenticationHeaderBaerer(_configuracao.TokenAcessoiFood)
                .DeleteAsync();
        }
    }
}
