/*
 * Configures, with the Entity Framework 6 fluent API, how paf_TAB_ECF maps to table TAB_ECF in
 * schema paf, keyed on Cod. It also sets up its five one-to-many links, each joined by a CodECF
 * column on the child type. None of them cascades on delete, so deleting an ECF row that any child
 * still references fails at the database and leaves the children in place.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    internal class paf_TAB_ECFMap : EntityTypeConfiguration<paf_TAB_ECF>
    {
        public paf_TAB_ECFMap()
        {
            this.ToTable("TAB_ECF", "paf");
            this.HasKey(s => s.Cod);
            this.HasMany(e => e.TAB_MapaResumos)
                .WithRequired(e => e.TAB_ECF)
                .HasForeignKey(e => e.CodECF)
                .WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_OperacoesNaoFiscais)
                .WithRequired(e => e.TAB_ECF)
                .HasForeignKey(e => e.CodECF)
                .WillCascadeOnDelete(false);
            // Unlike the two required links above, notes, service orders and pre-sales may exist
            // without an ECF. Their CodECF must therefore be a nullable type on the child entity.
            this.HasMany(e => e.TAB_Notas)
                .WithOptional(e => e.TAB_ECF)
                .HasForeignKey(e => e.CodECF)
                .WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_OrdensServicosNews)
                .WithOptional(e => e.TAB_ECF)
                .HasForeignKey(e => e.CodECF)
                .WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_PreVendas)
                .WithOptional(e => e.TAB_ECF)
                .HasForeignKey(e => e.CodECF)
                .WillCascadeOnDelete(false);
        }
    }
}
