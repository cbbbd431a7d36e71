// Member of TAB_CulturasTipos that the grain impurity discount queries read, written from those users;
// the map leaves the column to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_CulturasTipos
    {
        public string Descricao { get; set; }
    }
}
