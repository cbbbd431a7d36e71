/*
 * Configures how Entity Framework maps agro_TAB_Atividades onto the agro.TAB_Atividades table. It
 * sets the key, the column type of Area, and two optional one-to-many links whose child rows point
 * back through CodAtividades.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    internal class agro_TAB_AtividadesMap : EntityTypeConfiguration<agro_TAB_Atividades>
    {
        public agro_TAB_AtividadesMap()
        {

            this.ToTable("TAB_Atividades", "agro");
            this.HasKey(s => s.Cod);

            // Area is stored as SQL Server money, which keeps four decimals, so a fifth decimal is
            // rounded away on save.
            this.Property(e => e.Area)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            // WithOptional lets CodAtividades be null on each child. With cascade off, deleting an
            // activity never removes its child rows in the database.
            this.HasMany(e => e.agro_TAB_AtividadesInsumos)
                    .WithOptional(e => e.agro_TAB_Atividades)
                    .HasForeignKey(e => e.CodAtividades)
                    .WillCascadeOnDelete(false);

            this.HasMany(e => e.agro_TAB_AtividadesTalhoes)
                    .WithOptional(e => e.agro_TAB_Atividades)
                    .HasForeignKey(e => e.CodAtividades)
                    .WillCascadeOnDelete(false);

        }
    }
}
