/*
 * Client for diagnosis lookups on UrlAgrotoxicos_Diagnostico. One token and one Comunicacao are
 * created per instance and shared by a lookup by code, a filtered paged search and a fetch of all.
 * Each method turns the JSON reply into Diagnostico objects, and any failure is rethrown as a
 * plain Exception.
 */
using Jalritor.Util.API;
using System;
using Jalritor.Util.AppPortal.Agrotoxico.Entidades;
using System.Collections.Generic;
using Jalritor.Util.AppPortal;

using Evvavex.Serialization.Json;

namespace Jalritor.Util.AppPortal.Agrotoxico
{
    public class Diagnosticos : UrlAppPortal
    {
        private string token;
        private Comunicacao comuni;
        
        public Diagnosticos() : base(true)
        {
            // The token is generated only in the constructor, so it stays fixed for the lifetime
            // of this object.
            token = new TokenInterno().GerarTokenPortal(0);
            comuni = new Comunicacao(base.UrlApiAppPortal, base.UrlAgrotoxicos_Diagnostico).asAuthenticationHeaderBasic(token);
        }

        #region Buscar
        /// <summary>
        /// A single diagnosis comes back only if the reply deserializes to exactly one element. A
        /// null list, zero elements or several elements all yield null.
        /// </summary>
        public Diagnostico Buscar(int cod)
        {
            try
            {
                var jsonRetornado = comuni.GetAsync(cod);
                List<Diagnostico> entCollection = JsonHelper.DeserializeObjectList<Diagnostico>(jsonRetornado);
                if (entCollection != null && entCollection.Count == 1)
                    return entCollection[0];
                else
                    return null;
            }
            catch (Exception ex)
            {
                // Rewrapped with the original message and its InnerException, but not the caught
                // exception, so the original exception type is not visible to callers.
                throw new Exception(ex.Message, ex.InnerException);
            }
        }

        /// <summary>
        /// All four keys are always sent. For example, Buscar("x", 3) sends filtroDescricao "x",
        /// pagina 3, tamanhoPagina 20 and retornarIntegracoes false.
        /// </summary>
        public List<Diagnostico> Buscar(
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
                return JsonHelper.DeserializeObjectList<Diagnostico>(jsonRetornado); ;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex.InnerException);
            }
        }

        /// <summary>
        /// Only the integrations flag goes out, and the deserialized list is returned unchanged.
        /// </summary>
        public List<Diagnostico> BuscarTodos(bool retornarIntegracoes = false)
        {
            try
            {
                var parametros = new Dictionary<string, object>();
                parametros.Add("retornarIntegracoes", retornarIntegracoes);

                var jsonRetornado = comuni.GetAsync(parametros);
                return JsonHelper.DeserializeObjectList<Diagnostico>(jsonRetornado); ;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex.InnerException);
            }
        }
        #endregion
    }
}
