/*
 * Join record that pairs a TAB_Bancos with a TAB_Empresas. Both keys are nullable, and each has a
 * virtual navigation property.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_BancosEmpresas
    {
        public TAB_BancosEmpresas()
        {
        }

        public int Cod { get; set; }
        public int? CodBancos { get; set; }
        public int? CodEmpresas { get; set; }
        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual TAB_Bancos TAB_Bancos { get; set; }
    }
}
