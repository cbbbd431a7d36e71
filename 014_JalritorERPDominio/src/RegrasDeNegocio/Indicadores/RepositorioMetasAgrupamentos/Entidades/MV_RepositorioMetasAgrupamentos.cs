/*
 * View model for one grouping row of a goal repository.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.RepositorioMetasAgrupamentos.Entidades
{
    public class MV_RepositorioMetasAgrupamentos
    {
        public int Cod { get; set; }
        /// <summary>
        /// CarregarDados fills only Cod, TipoAgrupamento, FonteDados and Descricao. The other
        /// properties keep their defaults there.
        /// </summary>
        public string Descricao { get; set; }
        public int TipoAgrupamento { get; set; }
        public FonteDados FonteDados { get; set; }
        public int FonteDadosKey { get; set; }
        public int? CodIndicadoresNewRepositorioMetas { get; set; }
        public string TipoAgrupamentoDescricao { get; set; }
    }
}
