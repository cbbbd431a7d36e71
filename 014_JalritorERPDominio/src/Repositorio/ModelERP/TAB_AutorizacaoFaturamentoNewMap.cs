/*
 * Maps the authorization entity to TAB_AutorizacaoFaturamentoNew with key Cod. Each CPR contract
 * write-off may point to one authorization through the nullable CodAutorizacaoFaturamentoNew, and
 * the database gets no cascading delete for that link.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    internal class TAB_AutorizacaoFaturamentoNewMap : EntityTypeConfiguration<TAB_AutorizacaoFaturamentoNew>
    {
        public TAB_AutorizacaoFaturamentoNewMap()
        {
            this.ToTable("TAB_AutorizacaoFaturamentoNew");
            // Primary Key
            this.HasKey(s => s.Cod);
            // Relationships
            this.HasMany(t => t.TAB_ContratosGraosCPRBaixas)
                .WithOptional(t => t.TAB_AutorizacaoFaturamentoNew)
                .HasForeignKey(t => t.CodAutorizacaoFaturamentoNew)
                .WillCascadeOnDelete(false);
        }
    }
}
