/*
 * Client for crop (Cultura) lookups on the portal API. The constructor builds one Comunicacao
 * bound to UrlAgrotoxicos_Cultura and authenticated with a generated token. Each Buscar method
 * reuses that Comunicacao, sends either a code or a parameter dictionary, and deserializes the
 * JSON reply into Cultura objects.
 */
using Jalritor.Util.API;
using System;
using Jalritor.Util.AppPortal.Agrotoxico.Entidades;
using System.Collections.Generic;
using Jalritor.Util.AppPortal;

using Evvavex.Serialization.Json;

namespace Jalritor.Util.AppPortal.Agrotoxico
{
    public class Culturas : UrlAppPortal
    {
        private string token;
        private Comunicacao comuni;
        
        /// <summary>
        /// The token and Comunicacao are created once here, and nothing in the class regenerates
        /// them, so every call on this instance uses the same token.
        /// </summary>
        public Culturas() : base(true)
        {
            token = new TokenInterno().GerarTokenPortal(0);
            comuni = new Comunicacao(base.UrlApiAppPortal, base.UrlAgrotoxicos_Cultura).asAuthenticationHeaderBasic(token);
        }

        #region Buscar
        /// <summary>
        /// Returns the element only when the list has exactly one entry. A null list, an empty list
        /// or two or more entries all give null.
        /// </summary>
        public Cultura Buscar(int cod)
        {
            try
            {
                var jsonRetornado = comuni.GetAsync(cod);
                List<Cultura> entCollection = JsonHelper.DeserializeObjectList<Cultura>(jsonRetornado);
                if (entCollection != null && entCollection.Count == 1)
                    return entCollection[0];
                else
                    return null;
            }
            catch (Exception ex)
            {
                // The new exception keeps the message and the caught exception's InnerException,
                // but not the caught exception itself, so callers lose its type and stack trace.
                throw new Exception(ex.Message, ex.InnerException);
            }
        }

        /// <summary>
        /// With no arguments this sends an empty description filter, page 1, page size 20 and no
        /// integrations. The list is returned as deserialized, with no count check.
        /// </summary>
        public List<Cultura> Buscar(
            string filtroDescricao = ""
            , int pagina = 1
            , int tamanhoPagina = 20, bool retornarIntegracoes = false)
        {
            try
            {
				var parametros = new Dictionary<string, object>();
				parametros.Add("filtroDescricao", filtroDescricao);
				parametros.Add("pagina", pagina);
				parametros.Add("tamanhoPagina", tamanhoPagina);
				parametros.Add("retornarIntegracoes", retornarIntegracoes);

                var jsonRetornado = comuni.GetAsync(parametros);
                return JsonHelper.DeserializeObjectList<Cultura>(jsonRetornado); ;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex.InnerException);
            }
        }

        /// <summary>
        /// Sends only retornarIntegracoes, with no filter or paging values.
        /// </summary>
        public List<Cultura> BuscarTodos(bool retornarIntegracoes = false)
        {
            try
            {
                var parametros = new Dictionary<string, object>();
                parametros.Add("retornarIntegracoes", retornarIntegracoes);

                var jsonRetornado = comuni.GetAsync(parametros);
                return JsonHelper.DeserializeObjectList<Cultura>(jsonRetornado); ;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex.InnerException);
            }
        }
        #endregion
    }
}
