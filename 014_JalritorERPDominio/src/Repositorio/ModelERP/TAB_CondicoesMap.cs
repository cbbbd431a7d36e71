/*
 * Maps TAB_Condicoes for Entity Framework 6 with key Cod. TAB_CondicoesEmpresas and
 * TAB_UsuariosCondicoes rows must each name a condition, while TAB_OrdensServicosNew rows may
 * leave CodCondicoes null. No link cascades on delete, so required children block removal of their
 * condition.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    
    internal class TAB_CondicoesMap : EntityTypeConfiguration<TAB_Condicoes>
    {
        public TAB_CondicoesMap()
        {
			this.ToTable("TAB_Condicoes");
			this.HasKey<int>(s => s.Cod);

			// Relationships
			this.HasMany<TAB_OrdensServicosNew>(e => e.TAB_OrdensServicosNew)
				.WithOptional(e => e.TAB_Condicoes)
				.HasForeignKey(e => e.CodCondicoes)
				.WillCascadeOnDelete(false);

			// Relationships
			this.HasMany<TAB_CondicoesEmpresas>(e => e.TAB_CondicoesEmpresas)
				.WithRequired(e => e.TAB_Condicoes)
				.HasForeignKey(e => e.CodCondicoes)
				.WillCascadeOnDelete(false);

			// Relationships
			this.HasMany<TAB_UsuariosCondicoes>(e => e.TAB_UsuariosCondicoes)
				.WithRequired(e => e.TAB_Condicoes)
				.HasForeignKey(e => e.CodCondicoes)
				.WillCascadeOnDelete(false);

        }
    }
}
