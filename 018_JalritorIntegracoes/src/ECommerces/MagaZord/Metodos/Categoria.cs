/*
 * Reads the store's category tree from the v2 categoria endpoint and turns it into either the
 * direct children of a given parent or a readable path from the root down to one category. Both
 * public methods fetch the full list again on every call through GetCategories, which sends the
 * Basic authorization header built by RetornaHeaders. Failures are handed to
 * MagaZordHelper.TrataErro, which always throws, so errors leave both methods as exceptions rather
 * than as an empty result.
 */
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.MagaZord.Model;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using Jalritor.Util.API;
using System.Net.Http;
using Jalritor.Util.API.Entidades;
using Evvavex.Serialization.Json;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.Integracoes.ECommerces.MagaZord.Metodos
{
    sealed class Categoria
    {
        private readonly string _urlComunicacao;
        private readonly string _token;
        private readonly string _codProdutoIntegracao;

        public Categoria(string urlComunicacao, string token, string codProdutoIntegracao)
        {
            _urlComunicacao = urlComunicacao;
            _token = token;
            _codProdutoIntegracao = codProdutoIntegracao;
        }

        public Categoria(string urlComunicacao, string token)
        {
            _urlComunicacao = urlComunicacao;
            _token = token;

        }
        /// <summary>
        /// Keeps items whose pai equals the argument, so passing null returns only items without a
        /// parent. Each match becomes a category with the numeric id as Cod text and nome as
        /// Descricao.
        /// </summary>
        public List<Entidades.Categoria> RetornaCategorias(int? categoria)
        {
            var categorias = new List<Entidades.Categoria>();
            try
            {
                var categoryResponse = GetCategories();
                categorias = categoryResponse.data.items.Where(x => x.pai == categoria).Select(item => new Entidades.Categoria()
                {
                    Cod = item.id.ToString(),
                    Descricao = item.nome,
                }).ToList();
            }
            catch (WebException ex)
            {
                MagaZordHelper.TrataErro(ex);
            }
            catch (RegraDeNegocioException ex)
            {
                MagaZordHelper.TrataErro(ex.Message);

            }
            catch (Exception e)
            {
                MagaZordHelper.TrataErro(e.Message);
            }

            return categorias;
        }

        public string RetornaCategoriaCaminhoRaiz(int categoriaPesquisar)
        {
            try
            {
                var categorias = GetCategories();

                var categoriaAtual = categorias.data.items.FirstOrDefault(x => x.id == categoriaPesquisar);
                if (categoriaAtual == null)
                    throw new Exception("Categoria não encontrada.");

                var caminhoized = new List<string>();
                // Walks up through pai links from the found category, collecting names child
                // first, and stops when no item has the id held in pai. For example, id 5
                // "Camisas" with pai 1 "Roupas" collects Camisas then Roupas, which is reversed
                // and joined to "Roupas > Camisas".
                while (categoriaAtual != null)
                {
                    caminhoized.Add(categoriaAtual.nome);
                    categoriaAtual = categorias.data.items.FirstOrDefault(x => x.id == categoriaAtual.pai);
                }
                caminhoized.Reverse();
                return string.Join(" > ", caminhoized);
            }
            catch (Exception e)
            {
                MagaZordHelper.TrataErro(e.Message);
            }
            return string.Empty;
        }

        private List<ParameterHeader> RetornaHeaders()
        {

            var headers = new List<ParameterHeader>();
            var header = new ParameterHeader();
            header.Name = "Authorization";
            // The token goes into the header exactly as given, with no encoding applied here.
            header.Value = "Basic " + _token;
            headers.Add(header);

            return headers;
        }

        private CategoryResponse GetCategories()
        {
            var finalResult = new Comunicacao(_urlComunicacao, "/api/v2/site/categoria", "")
                .asParameterHeader(RetornaHeaders()).GetAsync();

            var categoriasRetornadas = JsonHelper.DeserializeObject<CategoryResponse>(finalResult);
            if (categoriasRetornadas == null)
                throw new Exception("Não foi possível carregar as categorias.");
            return categoriasRetornadas;
        }
    }
}
