/*
 * Client for measurement units on UrlAgrotoxicos_UnidadeMedida. The constructor generates the
 * token and builds the shared Comunicacao. Three queries send a code or a parameter dictionary and
 * deserialize the JSON into UnidadeMedida, whose constructor already creates an empty integration
 * list.
 */
using Jalritor.Util.API;
using System;
using Jalritor.Util.AppPortal.Agrotoxico.Entidades;
using System.Collections.Generic;
using Jalritor.Util.AppPortal;

using Evvavex.Serialization.Json;

namespace Jalritor.Util.AppPortal.Agrotoxico
{
    public class UnidadesMedida : UrlAppPortal
    {
        private string token;
        private Comunicacao comuni;
        
        public UnidadesMedida() : base(true)
        {
            // The token is generated here, once, and every call on this instance reuses it.
            token = new TokenInterno().GerarTokenPortal(0);
            comuni = new Comunicacao(base.UrlApiAppPortal, base.UrlAgrotoxicos_UnidadeMedida).asAuthenticationHeaderBasic(token);
        }

        #region Buscar
        /// <summary>
        /// Yields the unit only if exactly one comes back. An empty, null or multi-element list
        /// gives null.
        /// </summary>
        public UnidadeMedida Buscar(int cod)
        {
            try
            {
                var jsonRetornado = comuni.GetAsync(cod);
                List<UnidadeMedida> entCollection = JsonHelper.DeserializeObjectList<UnidadeMedida>(jsonRetornado);
                if (entCollection != null && entCollection.Count == 1)
                    return entCollection[0];
                else
                    return null;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex.InnerException);
            }
        }

        /// <summary>
        /// For example, Buscar("kg", 2) sends filtroDescricao "kg", pagina 2, tamanhoPagina 20 and
        /// retornarIntegracoes false.
        /// </summary>
        public List<UnidadeMedida> Buscar(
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
                return JsonHelper.DeserializeObjectList<UnidadeMedida>(jsonRetornado); ;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex.InnerException);
            }
        }

        /// <summary>
        /// Sends just the integrations flag and returns the deserialized list unchanged.
        /// </summary>
        public List<UnidadeMedida> BuscarTodos(bool retornarIntegracoes = false)
        {
            try
            {
                var parametros = new Dictionary<string, object>();
                parametros.Add("retornarIntegracoes", retornarIntegracoes);

                var jsonRetornado = comuni.GetAsync(parametros);
                return JsonHelper.DeserializeObjectList<UnidadeMedida>(jsonRetornado); ;
            }
            catch (Exception ex)
            {
                // Any failure surfaces as a plain Exception, and the original exception type is
                // not kept.
                throw new Exception(ex.Message, ex.InnerException);
            }
        }
        #endregion
    }
}
