/*
 * Fetches the products authorized under one MAPA registration number from the SISDEV service and
 * turns them into the application's Produto list. RetornaProdutos calls Get, which builds the
 * request path and sends an authenticated GET using the base URL and token from the
 * ConfiguracoesSISDEV given to the constructor. Get then deserializes the reply into Agrotoxicos
 * items, and each item becomes one Produto. Errors are passed to SISDEVHelper.TrataErro rather
 * than thrown from RetornaProdutos.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SISDEV.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SISDEV.Produtos.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Produtos
{
    internal class IntegrarProduto
    {
        private ConfiguracoesSISDEV _configuracoesSISDEV;

        internal IntegrarProduto(ConfiguracoesSISDEV configuracoesSISDEV)
        {
            _configuracoesSISDEV = configuracoesSISDEV;
        }


        #region Metodos Internos

        internal List<Integracoes.Agrotoxicos.Entidades.Produto> RetornaProdutos(string numeroRegistroMAPA)
        {
            List<Integracoes.Agrotoxicos.Entidades.Produto> retorno = new List<Integracoes.Agrotoxicos.Entidades.Produto>();

            try
            {
                // The whole reply is fetched and deserialized before any Produto is built, so a
                // failed request leaves the list empty.
                var produtosRetorno = Get(numeroRegistroMAPA);
                foreach (var pro in produtosRetorno)
                {
                    retorno.Add(new Integracoes.Agrotoxicos.Entidades.Produto()
                    {
                        Cod = pro.id,
                        Descricao = string.Format("{0} - {1} - {2} - {3} - {4} - {5} - {6}", pro.id, pro.nome, pro.fabricante, pro.embalagem, pro.tipoEmbalagem, pro.volume, pro.unidade)
                    });
                }
            }
            catch (RegraDeNegocioException ex)
            {
                SISDEVHelper.TrataErro(ex.Message, Origem.None, true);
            }
            catch (System.Net.WebException ex)
            {
                SISDEVHelper.TrataErro(ex, Origem.None, true);
            }
            catch (Exception ex)
            {
                SISDEVHelper.TrataErro(ex.Message, Origem.None, true);
            }

            // If TrataErro returns instead of throwing, the caller gets whatever was built before
            // the failure, which may be an empty list.
            return retorno;
        }

        #endregion


        #region Metodos API

        private List<Model.Agrotoxicos> Get(string numeroRegistroMAPA)
        {
            // Slashes in the registration number become hyphens so that it stays a single path
            // segment. For example, "123/45" gives "/produtoAutorizado/codMAPA/123-45".
            string path = string.Format("/produtoAutorizado/codMAPA/{0}", numeroRegistroMAPA.Replace("/", "-"));

            ParameterHeader header = SISDEVHelper.RetornaParameterHeader();

            var response = new Comunicacao(_configuracoesSISDEV.UrlBase, path, "")
                .asParameterHeader(header)
                .asAuthenticationHeaderBasic(_configuracoesSISDEV.Token)
                .GetAsync();

            return JsonHelper.DeserializeObjectList<Model.Agrotoxicos>(response);
        }

        #endregion

    }
}
