/*
 * Carries a grouping's code, description and type as one list entry.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.RepositorioMetasAgrupamentos.Entidades
{
    public class MV_AgrupamentosValores
    {
        public string CodAgrupamento { get; set; }
        public string DescricaoAgrupamento { get; set; }
        public int TipoAgrupamento { get; set; }
    }
}
