// Members of TAB_ProducoesSementesStatus that the seed production report (Relatorios/ProducoesSementes) reads, written
// from its users; the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProducoesSementesStatus
    {
        public string Descricao { get; set; }
    }
}
