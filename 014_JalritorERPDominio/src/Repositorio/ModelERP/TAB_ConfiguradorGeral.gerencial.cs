// Members of TAB_ConfiguradorGeral that the expedition reports (Relatorios/Expedicao) read, written
// from that user: whether the printouts show the products' cubage and the orders' carrier; the map
// leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeral
    {
        public bool? ImprimirCubagemProduto { get; set; }
        public bool? ImprimirTransportadorPedidoExpedicao { get; set; }
    }
}
