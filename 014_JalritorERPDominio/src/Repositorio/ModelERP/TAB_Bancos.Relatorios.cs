// Members of TAB_Bancos that the reports (Relatorios/) read, written from those users; the map leaves them
// to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Bancos
    {
        /// <summary>"H": the account holds cheques (its cash payments print as cheques).</summary>
        public string TipoBanco { get; set; }
    }
}
