/*
 * Data class that links one TAB_AurynPendencias record to one TAB_ObjetosConfiguracaoCheckList
 * record through two required int keys, stores a string Valor, and has virtual navigation
 * properties to both.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_AurynPendenciasCheckListObjetos
    {
        public TAB_AurynPendenciasCheckListObjetos()
        {
        }

        public int Cod { get; set; }
        public int CodAurynPendencias { get; set; }
        public int CodObjetosConfiguracaoCheckList { get; set; }
        public string Valor { get; set; }
        public virtual TAB_AurynPendencias TAB_AurynPendencias { get; set; }
        public virtual TAB_ObjetosConfiguracaoCheckList TAB_ObjetosConfiguracaoCheckList { get; set; }
    }
}
