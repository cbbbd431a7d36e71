/*
 * Pairs a maximum average term with its maximum discount percentage; both are required values.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeralDescontoMaximoPrazoMedio
    {
        public int Cod { get; set; }
        public int PrazoMedioMaximo { get; set; }
        public decimal PercentualDescontoMaximo { get; set; }
    }
}
