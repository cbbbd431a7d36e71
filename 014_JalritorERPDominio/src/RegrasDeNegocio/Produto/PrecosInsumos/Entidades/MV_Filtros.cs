/*
 * Holds the criteria for the price-and-cost query. The constructor starts both code lists empty,
 * so the query's Count checks need no null tests.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.PrecosInsumos.Entidades
{
    public class MV_Filtros
    {

        public MV_Filtros()
        {
            CodTabelas = new List<int>();
            CodGrupos = new List<int>();
        }

        public int CodProdutos { get; set; }

        public int SituacaoProdutos { get; set; }

        public bool Impressao { get; set; }

        public List<int> CodGrupos { get; set; }

        public List<int> CodTabelas { get; set; }

    }
}
