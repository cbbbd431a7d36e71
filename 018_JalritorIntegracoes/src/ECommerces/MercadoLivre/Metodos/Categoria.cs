/*
 * Fetches category data from the marketplace's REST API and maps it into the integration's own
 * entities. Every public method sends a GET through Get, which pairs the configured WebService
 * address with a relative path and the header set given to the constructor, then reads the JSON
 * through DeserializeObject. Network failures go to MercadoLivreHelper.TratarErro with the whole
 * exception, other failures with their message only; TokenException and RegraDeNegocioException
 * are not caught here and reach the caller unchanged. When TratarErro returns instead of throwing,
 * each method gives an empty list or an empty string.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.MercadoLivre.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;

namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Metodos
{
    /// <summary>
    /// Reads the marketplace's category tree and a category's attributes.
    /// </summary>
    internal class Categoria
    {
        private ECommerceConfiguracao _eCommerceConfiguracao;
        /// <summary>
        /// Sent with every request this instance makes; the constructor stores both fields without
        /// checking them.
        /// </summary>
        private ParameterHeader _parameterHeader;

        public Categoria(ECommerceConfiguracao eCommerceConfiguracao, ParameterHeader parameterHeader)
        {
            _eCommerceConfiguracao = eCommerceConfiguracao;
            _parameterHeader = parameterHeader;
        }

        /// <summary>
        /// Without a category, the site's top categories (sites/MLB/categories); with one, that
        /// category's children, each naming it as parent.
        /// </summary>
        internal List<Entidades.Categoria> RetornaCategorias(string categoria)
        {
            try
            {
                // Null, empty or blank text all ask for the site's top level, so none of them is
                // sent as a category id.
                if (string.IsNullOrWhiteSpace(categoria))
                {
                    return DeserializeObject<List<Category>>(Get("sites/MLB/categories"))
                        .Select(c => new Entidades.Categoria { Cod = c.id, Descricao = c.name }).ToList();
                }

                // Each child records the id passed in as its parent; if the reply has no
                // children_categories, Select throws ArgumentNullException, which the general
                // catch hands to TratarErro.
                return GetCategoria(categoria).children_categories
                    .Select(c => new Entidades.Categoria { Cod = c.id, Descricao = c.name, CodCategoriaPai = categoria }).ToList();
            }
            catch (WebException ex)
            {
                MercadoLivreHelper.TratarErro(ex);
            }
            catch (Exception ex) when (!(ex is Excecao.TokenException) && !(ex is Util.UI.Mensagens.Exception.RegraDeNegocioException))
            {
                MercadoLivreHelper.TratarErro(ex.Message);
            }
            // Reached only when TratarErro returns without throwing.
            return new List<Entidades.Categoria>();
        }

        /// <summary>
        /// The attributes a listing of the category takes, with their kind, the flags that make
        /// them required, their allowed values and units.
        /// </summary>
        internal List<CategoriaAtributosRetorno> RetornaCategoriasAtributos(string categoria)
        {
            try
            {
                // Null tags turn every flag false, and null values or allowed_units become empty
                // lists, so callers can enumerate Valores and UnidadesPermitidas without null
                // checks; an attribute with required true and no values gives Obrigatorio true and
                // an empty Valores.
                return DeserializeObject<List<CategoryAttributesResponse>>(Get($"categories/{categoria}/attributes"))
                    .Select(a => new CategoriaAtributosRetorno
                    {
                        Cod = a.id,
                        Descricao = a.name,
                        Tipo = a.value_type,
                        MultiValor = a.tags != null && a.tags.multivalued,
                        PermiteVariacoes = a.tags != null && a.tags.allow_variations,
                        TipoObrigatoriedade = new TipoObrigatoriedade
                        {
                            Obrigatorio = a.tags != null && a.tags.required,
                            NovoObrigatorio = a.tags != null && a.tags.new_required,
                            ObrigatorioCondicional = a.tags != null && a.tags.conditional_required,
                            ObrigatorioCatalogo = a.tags != null && a.tags.catalog_required
                        },
                        Valores = (a.values ?? new List<Value>()).Select(v => new CategoriaAtributosListaValor { Cod = v.id, Descricao = v.name }).ToList(),
                        UnidadesPermitidas = (a.allowed_units ?? new List<AllowedUnit>()).Select(u => new CategoriaAtributosListaValor { Cod = u.id, Descricao = u.name }).ToList()
                    }).ToList();
            }
            catch (WebException ex)
            {
                MercadoLivreHelper.TratarErro(ex);
            }
            catch (Exception ex) when (!(ex is Excecao.TokenException) && !(ex is Util.UI.Mensagens.Exception.RegraDeNegocioException))
            {
                MercadoLivreHelper.TratarErro(ex.Message);
            }
            return new List<CategoriaAtributosRetorno>();
        }

        /// <summary>
        /// The category's path from the root, as names joined with " > ".
        /// </summary>
        internal string RetornaCategoriaCaminhoRaiz(string categoria)
        {
            try
            {
                // Names are joined in the order the reply lists them in path_from_root; for A, B
                // and C the result is A > B > C.
                return string.Join(" > ", GetCategoria(categoria).path_from_root.Select(c => c.name));
            }
            catch (WebException ex)
            {
                MercadoLivreHelper.TratarErro(ex);
            }
            catch (Exception ex) when (!(ex is Excecao.TokenException) && !(ex is Util.UI.Mensagens.Exception.RegraDeNegocioException))
            {
                MercadoLivreHelper.TratarErro(ex.Message);
            }
            return string.Empty;
        }

        /// <summary>
        /// Shared by the children and path lookups; each call makes its own request, with nothing
        /// cached.
        /// </summary>
        private CategoryResponse GetCategoria(string categoria)
        {
            return DeserializeObject<CategoryResponse>(Get($"categories/{categoria}"));
        }

        private string Get(string apiUrl)
        {
            // Builds a new Comunicacao per call; the body comes back as a string for
            // DeserializeObject.
            return new Comunicacao(_eCommerceConfiguracao.WebService, apiUrl, "").asParameterHeader(_parameterHeader).GetAsync();
        }

        private static T DeserializeObject<T>(string json)
        {
            return JsonHelper.DeserializeObject<T>(json);
        }
    }
}
