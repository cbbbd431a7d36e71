/*
 * Maps TAB_FinanceiroTitulosSituacao for Entity Framework 6 and ties it to three child tables
 * through CodFinanceiroTitulosSituacao. None of these links cascade on delete.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FinanceiroTitulosSituacaoMap : EntityTypeConfiguration<TAB_FinanceiroTitulosSituacao>
    {
        public TAB_FinanceiroTitulosSituacaoMap()
        {
            this.ToTable("TAB_FinanceiroTitulosSituacao");
            this.HasKey(s => s.Cod);

            // This link and the TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao link below
            // are required, so a TAB_FinanceiroTitulosSituacao row that either child still refers
            // to cannot be deleted.
            this.HasMany(e => e.TAB_FinanceiroAdiantamentosConfiguracoes)
                .WithRequired(e => e.TAB_FinanceiroTitulosSituacao)
                .HasForeignKey(e => e.CodFinanceiroTitulosSituacao)
                .WillCascadeOnDelete(false);

            // On the TAB_FinanceiroTitulos side the column is nullable, so such a row can be saved
            // with no TAB_FinanceiroTitulosSituacao at all.
            this.HasMany(e => e.TAB_FinanceiroTitulos)
                .WithOptional(e => e.TAB_FinanceiroTitulosSituacao)
                .HasForeignKey(e => e.CodFinanceiroTitulosSituacao)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao)
                .WithRequired(e => e.TAB_FinanceiroTitulosSituacao)
                .HasForeignKey(e => e.CodFinanceiroTitulosSituacao)
                .WillCascadeOnDelete(false);
        }
    }
}
