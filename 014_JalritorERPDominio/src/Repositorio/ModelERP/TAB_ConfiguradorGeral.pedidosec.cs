// Members of TAB_ConfiguradorGeral that the e-commerce order integration reads (IntegrarPedido);
// the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeral
    {
        /// <summary>
        /// An order whose status the store changed moves on to its next status by itself.
        /// </summary>
        public bool UtilizaPassagemStatusAutomaticaPedidos { get; set; }

        /// <summary>
        /// Installment due dates fall on working days.
        /// </summary>
        public bool? GerarVencimentoParcelasEmDiasUteis { get; set; }
    }
}
