/*
 * Client for application types on UrlAgrotoxicos_TipoAplicacao. It creates one token and one
 * Comunicacao per instance and offers a lookup by code, a filtered paged search and a fetch of
 * all. Each method deserializes the reply into the entity class.
 */
using Jalritor.Util.API;
using System;
using Jalritor.Util.AppPortal.Agrotoxico.Entidades;
using System.Collections.Generic;
using Jalritor.Util.AppPortal;

using Evvavex.Serialization.Json;

namespace Jalritor.Util.AppPortal.Agrotoxico
{
    /// <summary>
    /// This class shares its name with the entity, so inside it the entity must be written
    /// Entidades.TipoAplicacao. The bare name refers to this client class.
    /// </summary>
    public class TipoAplicacao : UrlAppPortal
    {
        private string token;
        private Comunicacao comuni;
        
        public TipoAplicacao() : base(true)
        {
            token = new TokenInterno().GerarTokenPortal(0);
            comuni = new Comunicacao(base.UrlApiAppPortal, base.UrlAgrotoxicos_TipoAplicacao).asAuthenticationHeaderBasic(token);
        }

        #region Buscar
        /// <summary>
        /// Exactly one deserialized element is returned; a null list, zero elements or several
        /// elements give null.
        /// </summary>
        public Entidades.TipoAplicacao Buscar(int cod)
        {
            try
            {
                var jsonRetornado = comuni.GetAsync(cod);
                List<Entidades.TipoAplicacao> entCollection = JsonHelper.DeserializeObjectList<Entidades.TipoAplicacao>(jsonRetornado);
                if (entCollection != null && entCollection.Count == 1)
                    return entCollection[0];
                else
                    return null;
            }
            catch (Exception ex)
            {
                // Rewrapped keeping only the message and InnerException.
                throw new Exception(ex.Message, ex.InnerException);
            }
        }

        /// <summary>
        /// The defaults send an empty filter, page 1, 20 per page and no integrations. All four
        /// keys are always sent.
        /// </summary>
        public List<Entidades.TipoAplicacao> Buscar(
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
                return JsonHelper.DeserializeObjectList<Entidades.TipoAplicacao>(jsonRetornado); ;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex.InnerException);
            }
        }

        /// <summary>
        /// Only the integrations flag is sent, so this client applies no filter or page limit.
        /// </summary>
        public List<Entidades.TipoAplicacao> BuscarTodos(bool retornarIntegracoes = false)
        {
            try
            {
                var parametros = new Dictionary<string, object>();
                parametros.Add("retornarIntegracoes", retornarIntegracoes);

                var jsonRetornado = comuni.GetAsync(parametros);
                return JsonHelper.DeserializeObjectList<Entidades.TipoAplicacao>(jsonRetornado); ;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex.InnerException);
            }
        }
        #endregion
    }
}
