/*
 * Maps the currency entity to table TAB_Moedas keyed on Cod and links it one-to-many to
 * quotations, grain crop types and grain products through their CodMoedas columns, with cascade
 * delete turned off for each.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_MoedasMap : EntityTypeConfiguration<TAB_Moedas>
    {
        public TAB_MoedasMap()
        {
            // Primary Key
            this.ToTable("TAB_Moedas");
            this.HasKey(s => s.Cod);

            // Relationships
            this.HasMany(e => e.TAB_Cotacoes)
                .WithRequired(e => e.TAB_Moedas)
                .HasForeignKey(e => e.CodMoedas)
                .WillCascadeOnDelete(false);
            // Unlike quotations, which require a currency, these rows and grain products may leave
            // CodMoedas empty.
            this.HasMany(e => e.TAB_CulturasTiposGrao)
                .WithOptional(e => e.TAB_Moedas)
                .HasForeignKey(e => e.CodMoedas)
                .WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ProdutosGraos)
                .WithOptional(e => e.TAB_Moedas)
                .HasForeignKey(e => e.CodMoedas)
                .WillCascadeOnDelete(false);
        }
    }
}
