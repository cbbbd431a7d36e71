/*
 * Holds one approval group as a flat record: numeric keys for the product group and cost centre
 * sit beside their display texts, and the group's value ranges are kept as table rows.
 */
#region Usings

using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes.Entidades
{
    public class MV_GruposAprovacoes
    {
        #region Construtores

        public MV_GruposAprovacoes()
        {
            // Starting with an empty list lets callers add or enumerate ranges without a null
            // check, unless the property is later set to null.
            FaixasValores = new List<TAB_GruposAprovacoesFaixasValores>();
        }

        #endregion

        #region Propriedades

        public int Cod { get; set; }

        public string Descricao { get; set; }

        public int CodProdutosGrupos { get; set; }

        public int CodCentrosCusto { get; set; }

        public string Grupo { get; set; }

        public string CentroCusto { get; set; }

        public List<TAB_GruposAprovacoesFaixasValores> FaixasValores { get; set; }

        #endregion
    }
}
