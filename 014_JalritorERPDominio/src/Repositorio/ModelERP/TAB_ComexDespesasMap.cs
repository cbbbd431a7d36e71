/*
 * Maps Comex expenses to TAB_ComexDespesas with key Cod. Two child tables must point to an expense
 * through CodComexDespesas.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    internal class TAB_ComexDespesasMap : EntityTypeConfiguration<TAB_ComexDespesas>
    {
        public TAB_ComexDespesasMap()
        {
            this.ToTable("TAB_ComexDespesas");
            // Primary Key
            this.HasKey(s => s.Cod);
            // Relationships
            this.HasMany(t => t.TAB_ComexProcessosFinanceiroDespesas)
                .WithRequired(t => t.TAB_ComexDespesas)
                .HasForeignKey(t => t.CodComexDespesas)
                .WillCascadeOnDelete(false);
            // Like the process financial expenses above, identifier rows are required dependents
            // with cascade delete off.
            this.HasMany(t => t.TAB_ComexDespesasIdentificadoresDespesas)
                .WithRequired(t => t.TAB_ComexDespesas)
                .HasForeignKey(t => t.CodComexDespesas)
                .WillCascadeOnDelete(false);
        }
    }
}
