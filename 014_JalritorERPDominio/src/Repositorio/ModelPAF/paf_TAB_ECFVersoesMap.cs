/*
 * Maps paf_TAB_ECFVersoes to table TAB_ECFVersoes in schema paf, with key Cod. Each ECF must name
 * one version through CodECFVersoes, which completes the chain ECF → version → model → entry.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    internal class paf_TAB_ECFVersoesMap : EntityTypeConfiguration<paf_TAB_ECFVersoes>
    {
        public paf_TAB_ECFVersoesMap()
        {
            this.ToTable("TAB_ECFVersoes", "paf");
            this.HasKey(s => s.Cod);
            this.HasMany(e => e.TAB_ECFs)
                .WithRequired(e => e.TAB_ECFVersoes)
                .HasForeignKey(e => e.CodECFVersoes)
                .WillCascadeOnDelete(false);
        }
    }
}
