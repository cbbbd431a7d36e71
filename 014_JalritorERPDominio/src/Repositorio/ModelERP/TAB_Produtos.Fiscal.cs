// Members of TAB_Produtos that the REINF rules read (the service type a service product is reported
// under); the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Produtos
    {
        public int? CodigoTipoServicoEFDReinf { get; set; }
    }
}
