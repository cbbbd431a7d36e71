/*
 * Maps paf_TAB_ECFMarcas to table TAB_ECFMarcas in schema paf, with key Cod. Each entry owns many
 * models through the required CodECFMarcas column, and without cascade a referenced entry cannot
 * be deleted.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    internal class paf_TAB_ECFMarcasMap : EntityTypeConfiguration<paf_TAB_ECFMarcas>
    {
        public paf_TAB_ECFMarcasMap()
        {
            this.ToTable("TAB_ECFMarcas", "paf");
            this.HasKey(s => s.Cod);
            this.HasMany(e => e.TAB_ECFModelos)
                .WithRequired(e => e.TAB_ECFMarcas)
                .HasForeignKey(e => e.CodECFMarcas)
                .WillCascadeOnDelete(false);
        }
    }
}
