// Members of TAB_PreVenda that cancelling a pre-sale writes (the e-commerce order integration and
// the automatic cancellation routine): the reason text, and who changed the pre-sale last and when;
// the map leaves the columns to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_PreVenda
    {
        public string MotivoCancelamento { get; set; }
        public System.DateTime? DataUltimaAlteracao { get; set; }
        public int? CodUsuariosUltimaAlteracao { get; set; }
    }
}
