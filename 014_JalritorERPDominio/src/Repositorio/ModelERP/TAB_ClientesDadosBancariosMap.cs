/*
 * Maps TAB_ClientesDadosBancarios to its own table with Cod as key and stores the Limite amount in
 * a SQL Server money column.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ClientesDadosBancariosMap : EntityTypeConfiguration<TAB_ClientesDadosBancarios>
    {
        public TAB_ClientesDadosBancariosMap()
        {
            ToTable("TAB_ClientesDadosBancarios");
            this.HasKey(s => s.Cod);
            // Precision 19, scale 4 matches the fixed layout of money: up to 15 digits before the
            // point and 4 after it.
            this.Property(e => e.Limite).HasColumnType("money").HasPrecision(19, 4);
        }
    }
}
