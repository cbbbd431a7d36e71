/*
 * Checklist answer on a service order, linking the order to a checklist configuration object and
 * keeping the entered value as text.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_OrdensServicosNewCheckListObjetos
    {
        public int Cod { get; set; }
        /// <summary>
        /// Both foreign keys are nullable, so either link may be absent.
        /// </summary>
        public int? CodOrdensServicosNew { get; set; }
        public int? CodObjetosConfiguracaoCheckList { get; set; }
        public string Valor { get; set; }

        public virtual TAB_OrdensServicosNew TAB_OrdensServicosNew { get; set; }
        public virtual TAB_ObjetosConfiguracaoCheckList TAB_ObjetosConfiguracaoCheckList { get; set; }
    }
}
