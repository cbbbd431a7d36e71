/*
 * Entity Framework mapping that binds TAB_RotinasAutomaticasAlertaFinanceiroEmpresas to its
 * same-named table with Cod as key. Its link to the parent alert is declared from the parent side.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_RotinasAutomaticasAlertaFinanceiroEmpresasMap : EntityTypeConfiguration<TAB_RotinasAutomaticasAlertaFinanceiroEmpresas>
    {
        public TAB_RotinasAutomaticasAlertaFinanceiroEmpresasMap()
        {
            ToTable("TAB_RotinasAutomaticasAlertaFinanceiroEmpresas");
            HasKey(s => s.Cod);
        }
    }
}
