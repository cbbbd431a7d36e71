namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades
{
    /// <summary>
    /// A grouping (TipoAgrupamento: the id of the grouping enum) a goal repository is split by.
    /// </summary>
    public class MV_IndicadoresRepositorioMetasAgrupamentos
    {
        public int CodIndicadoresNewRepositorioMetas { get; set; }
        public int TipoAgrupamento { get; set; }
    }
}
