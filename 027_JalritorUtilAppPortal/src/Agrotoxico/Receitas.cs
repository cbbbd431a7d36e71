/*
 * Fetches one Produto with selected recipes. Buscar builds its own query string, sends it through
 * the Comunicacao created in the constructor, and deserializes the reply as a single Produto
 * rather than a list.
 */
using Jalritor.Util.API;
using System;
using Jalritor.Util.AppPortal.Agrotoxico.Entidades;
using System.Collections.Generic;
using Jalritor.Util.AppPortal;

using Evvavex.Serialization.Json;

namespace Jalritor.Util.AppPortal.Agrotoxico
{
    public class Receitas : UrlAppPortal
    {
        private string token;
        private Comunicacao comuni;
        
        public Receitas() : base(true)
        {
            token = new TokenInterno().GerarTokenPortal(0);
            comuni = new Comunicacao(base.UrlApiAppPortal, base.UrlAgrotoxicos_Receita).asAuthenticationHeaderBasic(token);
        }

        #region Buscar
        public Produto Buscar(int codProduto, List<int> codReceitas)
        {
            try
            {
                // Each recipe code is appended as a repeated key. For example, codProduto 7 with
                // codReceitas [3, 4] gives "?codProduto=7&codReceitas=3&codReceitas=4". An empty
                // list sends only codProduto, and a null list makes the foreach throw, which the
                // catch rewraps.
                var parametros = new System.Text.StringBuilder($"?codProduto={codProduto}");
                foreach (int receita in codReceitas)
                {
                    parametros.Append($"&codReceitas={receita}");
                }

                var jsonRetornado = comuni.GetAsync(parametros.ToString());

                return JsonHelper.DeserializeObject<Produto>(jsonRetornado);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex.InnerException);
            }
        }

        #endregion
    }
}
