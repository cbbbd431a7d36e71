/*
 * Client for product-crop rows (MV_ProdutoCultura). The constructor binds one authenticated
 * Comunicacao to UrlAgrotoxicos_ProdutoCultura. Two lookups reuse it, one by row code and one by
 * product code, and both deserialize the JSON reply.
 */
using Jalritor.Util.API;
using System;
using Jalritor.Util.AppPortal.Agrotoxico.Entidades;
using System.Collections.Generic;
using Jalritor.Util.AppPortal;

using Evvavex.Serialization.Json;

namespace Jalritor.Util.AppPortal.Agrotoxico
{
    public class ProdutoCulturas : UrlAppPortal
    {
        private string token;
        private Comunicacao comuni;
        
        public ProdutoCulturas() : base(true)
        {
            token = new TokenInterno().GerarTokenPortal(0);
            comuni = new Comunicacao(base.UrlApiAppPortal, base.UrlAgrotoxicos_ProdutoCultura).asAuthenticationHeaderBasic(token);
        }

        #region Buscar

        /// <summary>
        /// Single-row lookup: anything other than exactly one deserialized row, including none,
        /// yields null.
        /// </summary>
        public MV_ProdutoCultura Buscar(int cod)
        {
            try
            {
                var jsonRetornado = comuni.GetAsync(cod);
                List<MV_ProdutoCultura> entCollection = JsonHelper.DeserializeObjectList<MV_ProdutoCultura>(jsonRetornado);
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
        /// There is no paging here. Only codProduto is sent, and the whole deserialized list is
        /// returned.
        /// </summary>
        public List<MV_ProdutoCultura> BuscarPorProduto(int codProduto)
        {
            try
            {
				var parametros = new Dictionary<string, object>();
				parametros.Add("codProduto", codProduto);
				
                var jsonRetornado = comuni.GetAsync(parametros);
                return JsonHelper.DeserializeObjectList<MV_ProdutoCultura>(jsonRetornado); ;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex.InnerException);
            }
        }
        #endregion
    }
}
