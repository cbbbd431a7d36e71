/*
 * Percentage row of a grain moisture meter, pairing a moisture percentage with a PH percentage;
 * each row points to one meter.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_GraosMedidorUmidadePercentuais
    {
        public int Cod { get; set; }
        public int CodGraosMedidorUmidade { get; set; }
        public decimal PercentualUmidade { get; set; }
        public decimal PercentualPH { get; set; }

        public virtual TAB_GraosMedidorUmidade TAB_GraosMedidorUmidade { get; set; }
    }
}
