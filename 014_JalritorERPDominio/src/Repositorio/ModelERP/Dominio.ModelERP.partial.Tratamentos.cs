/*
 * Maps TAB_TratamentosSementes, TAB_TratamentosSementesLotes and TAB_UsuariosCondicoes to their
 * tables with Entity Framework 6 fluent configuration. Each map sets the Cod key, and only the
 * TAB_TratamentosSementes map declares a relationship.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	#region TAB_TratamentosSementes
	internal class TAB_TratamentosSementesMap : EntityTypeConfiguration<TAB_TratamentosSementes>
	{
		/// <summary>
		/// The lots link is required on CodTratamentosSementes, so a lot row cannot be saved
		/// without its parent. With cascade off, deleting a parent that still has lots fails.
		/// </summary>
		public TAB_TratamentosSementesMap()
		{
			ToTable("TAB_TratamentosSementes");
			// Primary Key
			HasKey(s => s.Cod);

			//Relationships
			this.HasMany(e => e.TAB_TratamentosSementesLotes)
				.WithRequired(e => e.TAB_TratamentosSementes)
				.HasForeignKey(e => e.CodTratamentosSementes)
				.WillCascadeOnDelete(false);
		}
	}
	#endregion TAB_TratamentosSementes
	#region TAB_TratamentosSementesLotes
	internal class TAB_TratamentosSementesLotesMap : EntityTypeConfiguration<TAB_TratamentosSementesLotes>
	{
		public TAB_TratamentosSementesLotesMap()
		{
			ToTable("TAB_TratamentosSementesLotes");
			// Primary Key
			HasKey(s => s.Cod);
		}
	}
	#endregion TAB_TratamentosSementesLotes
	#region TAB_UsuariosCondicoes
	internal class TAB_UsuariosCondicoesMap : EntityTypeConfiguration<TAB_UsuariosCondicoes>
	{
		public TAB_UsuariosCondicoesMap()
		{
			ToTable("TAB_UsuariosCondicoes");
			// Primary Key
			HasKey(s => s.Cod);
		}
	}
	#endregion TAB_UsuariosCondicoes
}
