/*
 * Fetches the agrotoxic product catalogue from SIGEN and turns it into the integration's own
 * Produto entities. RetornaProdutos calls Get, which issues a GET to the configured base URL and
 * deserializes the body, then maps each record. Any failure goes to SIGENHelper.TrataErro instead
 * of propagating.
 */
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.Produtos.Model;
using Jalritor.Util.API;
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Produtos
{
    class IntegrarProduto
    {
        private ConfiguracoesSIGEN _configuracoesSIGEN;
        internal IntegrarProduto(ConfiguracoesSIGEN configuracoesSIGEN)
        {
            _configuracoesSIGEN = configuracoesSIGEN;
        }

        /// <summary>
        /// If Get or the mapping throws, the error goes to TrataErro and whatever was added so far
        /// is returned. That is an empty list when the request itself fails.
        /// </summary>
        internal List<Integracoes.Agrotoxicos.Entidades.Produto> RetornaProdutos()
        {
            var listaProdutos = new List<Integracoes.Agrotoxicos.Entidades.Produto>();

            try
            {
                var listaAgrotoxicos = Get();


                foreach (var agrotoxico in listaAgrotoxicos)
                {
                    // Cod keeps the SIGEN id, and Descricao joins four fields with " - ". For
                    // example, id 15, brand "X", registration "123" and status "A" give "15 - X -
                    // 123 - A".
                    listaProdutos.Add(new Integracoes.Agrotoxicos.Entidades.Produto()
                    {
                        Cod = agrotoxico.idAgrotoxico,
                        Descricao = $"{agrotoxico.idAgrotoxico} - {agrotoxico.nmMarcaComercial} - {agrotoxico.nrRegistroMapa} - {agrotoxico.csSituacao}",
                    });
                }
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException e)
            {
                SIGENHelper.TrataErro(e.Message, Origem.None, true);
            }
            catch (System.Net.WebException e)
            {
                SIGENHelper.TrataErro(e, Origem.None, true);
            }
            catch (Exception e)
            {
                SIGENHelper.TrataErro(e.Message, Origem.None, true);
            }

            return listaProdutos;
        }

        private List<Model.Agrotoxico> Get()
        {
            string url = $"/Agrotoxico/Pesquisar?nrRegistroMapa=";

            var response = new Comunicacao(_configuracoesSIGEN.UrlBase, url).GetAsync();
            
            // Only the agrotoxicos list of the Produtos wrapper is returned, so the caller
            // iterates it directly.
            return Evvavex.Serialization.Json.JsonHelper.DeserializeObject<Model.Produtos>(response).agrotoxicos;
        }
    }
}
