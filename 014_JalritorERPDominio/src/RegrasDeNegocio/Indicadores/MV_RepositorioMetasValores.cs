using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    /// <summary>
    /// One goal value of a goal repository: the value set for one grouping (its code and
    /// description) over a period. The values of one imported row share CodAgrupamentosValores.
    /// </summary>
    public class MV_RepositorioMetasValores
    {
        public int Cod { get; set; }
        public int CodIndicadoresNewRepositorioMetas { get; set; }
        public int? CodIndicadoresNewRepositorioMetasAgrupamentos { get; set; }
        public int? CodAgrupamentosValores { get; set; }
        public string CodAgrupamento { get; set; }
        public string DescricaoAgrupamento { get; set; }
        public decimal? ValorMeta { get; set; }
        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }
    }
}
