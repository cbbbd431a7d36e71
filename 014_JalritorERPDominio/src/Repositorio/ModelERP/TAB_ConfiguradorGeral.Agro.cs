// Member of TAB_ConfiguradorGeral that the seed packaging rule (RegrasDeNegocio/Sementes/Embalagens)
// and the stock/sales reports read (1: lot details are kept per company).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeral
    {
        public byte? ControlarProdutosLotesDetalhesEmpresas { get; set; }
    }
}
