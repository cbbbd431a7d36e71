/*
 * Binds the TAB_ProcessosComponentes entity to its same-named table for Entity Framework, with Cod
 * as key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProcessosComponentesMap : EntityTypeConfiguration<TAB_ProcessosComponentes>
    {
        public TAB_ProcessosComponentesMap()
        {
            this.ToTable("TAB_ProcessosComponentes");
            this.HasKey(s => s.Cod);
        }
    }
}
