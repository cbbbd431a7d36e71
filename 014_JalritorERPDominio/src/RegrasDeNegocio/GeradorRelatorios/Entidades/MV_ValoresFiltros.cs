/*
 * Pairs a filter value with a field value, both as plain strings.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades
{
    public class MV_ValoresFiltros
    {
        public string ValorFiltro { get; set; }
        public string ValorCampo { get; set; }
    }
}
