// Members of TAB_Clientes that the REINF rules and the Funrural/Senar report read (1: the client contributes
// on gross revenue, so the INSS withheld on its services is 3.5%; how a rural producer contributes); the map
// leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Clientes
    {
        public byte? ContribuinteContribuicaoPrevidenciaria { get; set; }
        public Jalritor.Util.TipoTributacaoContribuicaoPrevidenciaria? TipoTributacaoContribuicaoPrevidenciaria { get; set; }
    }
}
