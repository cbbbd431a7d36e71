/*
 * Carries a seed lot's quantity data: its quantity type, its total grain and original lot
 * quantities, and the lot code.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.ProducoesSementes.Entidades
{
    public class MV_ProducoesSementes
    {
        public TipoQuantidadeSementes Tipo { get; set; }
        public decimal? QuantidadeTotalGraos { get; set; }
        public decimal? QuantidadeOriginalLote { get; set; }
        public string Lote { get; set; }
    }
}
