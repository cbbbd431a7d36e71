// Members of TAB_AutorizacaoFaturamentoNew that the royalty credit write-off of its items
// (RegrasDeNegocio/Graos/AutorizacaoFaturamento) reads: the company and customer billed.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_AutorizacaoFaturamentoNew
    {
        public int CodEmpresas { get; set; }
        public int CodClientes { get; set; }
    }
}
