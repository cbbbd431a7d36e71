/*
 * Sets Cod as key and 19, 4 precision on Quantidade for TAB_ComprasItensFaltantes. With no ToTable
 * call, the table name comes from convention.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ComprasItensFaltantesMap : EntityTypeConfiguration<TAB_ComprasItensFaltantes>
    {
        public TAB_ComprasItensFaltantesMap()
        {
            this.HasKey(s => s.Cod);
            this.Property(s => s.Quantidade).HasPrecision(19, 4);
        }
    }
}
