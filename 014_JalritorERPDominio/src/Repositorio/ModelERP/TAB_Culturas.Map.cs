/*
 * Configures how Entity Framework maps the TAB_Culturas entity: its table, its key Cod, the
 * decimal precision of CustoHA, and eight one-to-many links in which dependent tables point back
 * to a culture through CodCulturas. The constructor sets all of this, and none of the links
 * cascade on delete.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_CulturasMap : EntityTypeConfiguration<TAB_Culturas>
    {
        public TAB_CulturasMap()
        {
            ToTable("TAB_Culturas");
            HasKey(s => s.Cod);

            // CustoHA is stored with 19 digits in total, 4 of them after the point, which leaves
            // 15 digits for the integer part.
            Property(e => e.CustoHA)
                .HasPrecision(19, 4);

            // WithRequired makes CodCulturas a non-nullable foreign key on the dependent. Cascade
            // is off, so deleting a culture that is still referenced by such rows fails instead of
            // removing them.
            HasMany(e => e.TAB_CidadesCulturas)
                .WithRequired(e => e.TAB_Culturas)
                .HasForeignKey(e => e.CodCulturas)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_ClientesAreas)
                .WithRequired(e => e.TAB_Culturas)
                .HasForeignKey(e => e.CodCulturas)
                .WillCascadeOnDelete(false);

            // Visits use WithOptional, so their CodCulturas may be null and a visit can exist
            // without a culture. TAB_ProdutosGraos below follows the same rule.
            HasMany(e => e.TAB_ClientesVisitas)
                .WithOptional(e => e.TAB_Culturas)
                .HasForeignKey(e => e.CodCulturas)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_CulturasGrupos)
                .WithRequired(e => e.TAB_Culturas)
                .HasForeignKey(e => e.CodCulturas)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_CulturasIntegracoes)
                .WithRequired(e => e.TAB_Culturas)
                .HasForeignKey(e => e.CodCulturas)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_CulturasTiposGrao)
                .WithRequired(e => e.TAB_Culturas)
                .HasForeignKey(e => e.CodCulturas)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_ProdutosGraos)
                .WithOptional(e => e.TAB_Culturas)
                .HasForeignKey(e => e.CodCulturas)
                .WillCascadeOnDelete(false);

            // The element type of agrotoxico_TAB_Receita comes from the imported ModelAgrotoxico
            // namespace. Its link is required, like most links here.
            HasMany(e => e.agrotoxico_TAB_Receita)
                .WithRequired(e => e.TAB_Culturas)
                .HasForeignKey(e => e.CodCulturas)
                .WillCascadeOnDelete(false);
        }
    }
}
