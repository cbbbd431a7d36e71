/*
 * Maps agro_TAB_AtividadesTalhoes onto agro.TAB_AtividadesTalhoes with Cod as key. Its inverse
 * link to activities is configured from the activity side.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    internal class agro_TAB_AtividadesTalhoesMap : EntityTypeConfiguration<agro_TAB_AtividadesTalhoes>
    {
        public agro_TAB_AtividadesTalhoesMap()
        {

            this.ToTable("TAB_AtividadesTalhoes", "agro");
            this.HasKey(s => s.Cod);

            // Uses the same money type as the activity's Area, so both areas keep four decimals.
            this.Property(e => e.Area)
                .HasPrecision(19, 4)
                .HasColumnType("money");

        }
    }
}
