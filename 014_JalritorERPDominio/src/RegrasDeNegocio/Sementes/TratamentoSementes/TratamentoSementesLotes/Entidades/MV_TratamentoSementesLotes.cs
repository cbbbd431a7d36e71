/*
 * Model for one treated-lot line. GravarTratamentoSementesLotes updates the stored row only when
 * Edit is true and Cod is positive.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TratamentoSementes.TratamentoSementesLotes.Entidades
{
    public class MV_TratamentoSementesLotes
    {
        public int Cod { get; set; }
        public int CodTratamentosSementes { get; set; }
        public string Lote { get; set; }
        public decimal QuantidadeTratada { get; set; }
        public bool? Edit { get; set; }
    }
}
