/*
 * Client for product rows (MV_Produto) on UrlAgrotoxicos_Produto. One Comunicacao with a generated
 * token is built in the constructor and shared by a lookup by code and a filtered, paged search.
 * Both deserialize the JSON reply into MV_Produto lists.
 */
using Jalritor.Util.API;
using System;
using Jalritor.Util.AppPortal.Agrotoxico.Entidades;
using System.Collections.Generic;
using Jalritor.Util.AppPortal;

using Evvavex.Serialization.Json;

namespace Jalritor.Util.AppPortal.Agrotoxico
{
    public class Produtos : UrlAppPortal
    {
        private string token;
        private Comunicacao comuni;
        
        public Produtos() : base(true)
        {
            token = new TokenInterno().GerarTokenPortal(0);
            comuni = new Comunicacao(base.UrlApiAppPortal, base.UrlAgrotoxicos_Produto).asAuthenticationHeaderBasic(token);
        }

        #region Buscar
        /// <summary>
        /// Returns the row only when the reply deserializes to exactly one element; otherwise
        /// returns null.
        /// </summary>
        public MV_Produto Buscar(int cod)
        {
            try
            {
                var jsonRetornado = comuni.GetAsync(cod);
                List<MV_Produto> entCollection = JsonHelper.DeserializeObjectList<MV_Produto>(jsonRetornado);
                if (entCollection != null && entCollection.Count == 1)
                    return entCollection[0];
                else
                    return null;
            }
            catch (Exception ex)
            {
                // Callers get a plain Exception carrying the original message.
                throw new Exception(ex.Message, ex.InnerException);
            }
        }

        /// <summary>
        /// Both filters default to empty strings and are always sent, with page 1 and size 20 by
        /// default. Unlike the other Agrotoxico searches, there is no retornarIntegracoes flag.
        /// </summary>
        public List<MV_Produto> Buscar(
            string filtroMapa = ""
            , string filtroDescricao = ""
            , int pagina = 1
            , int tamanhoPagina = 20
            )
        {
            try
            {
				var parametros = new Dictionary<string, object>();
				parametros.Add("filtroMapa", filtroMapa);
				parametros.Add("filtroDescricao", filtroDescricao);
				parametros.Add("pagina", pagina);
				parametros.Add("tamanhoPagina", tamanhoPagina);

                var jsonRetornado = comuni.GetAsync(parametros);
                return JsonHelper.DeserializeObjectList<MV_Produto>(jsonRetornado); ;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex.InnerException);
            }
        }
        #endregion
    }
}
