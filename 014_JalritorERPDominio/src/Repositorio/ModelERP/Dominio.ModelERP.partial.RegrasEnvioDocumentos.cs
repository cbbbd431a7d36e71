/*
 * Configures how Entity Framework 6 maps TAB_ProvedoresContatos, TAB_RegrasEnvioDocumentos and its
 * child entities to database tables. Each class pins one entity's table name and its Cod primary
 * key inside its constructor. The two parent maps also declare one-to-many links that are optional
 * on the child side and never cascade on delete. These settings take effect only when an instance
 * is added to a DbModelBuilder's configurations while the model is built; nothing here runs at
 * query time.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	#region TAB_ProvedoresContatos
	internal class TAB_ProvedoresContatosMap : EntityTypeConfiguration<TAB_ProvedoresContatos>
	{
		public TAB_ProvedoresContatosMap()
		{
			// Naming the table explicitly keeps the mapping independent of EF's table-naming
			// conventions, so renaming the class does not point the entity at a different table.
			ToTable("TAB_ProvedoresContatos");
			// Primary Key
			HasKey(s => s.Cod);

			//Relationships
			this.HasMany(e => e.TAB_MensagensProvedores)
				.WithOptional(e => e.TAB_ProvedoresContatos)
				.HasForeignKey(e => e.CodProvedoresContatos)
				.WillCascadeOnDelete(false);
		}
	}
	#endregion TAB_ProvedoresContatos
	#region TAB_RegrasEnvioDocumentos
	internal class TAB_RegrasEnvioDocumentosMap : EntityTypeConfiguration<TAB_RegrasEnvioDocumentos>
	{
		/// <summary>
		/// Every link below uses the child's CodRegrasEnvioDocumentos column. WithOptional makes
		/// that column nullable, so a child row may exist with no rule. Because cascade is off,
		/// deleting a rule leaves its children in place rather than removing them.
		/// </summary>
		public TAB_RegrasEnvioDocumentosMap()
		{
			ToTable("TAB_RegrasEnvioDocumentos");
			// Primary Key
			HasKey(s => s.Cod);

			//Relationships
			this.HasMany(e => e.TAB_RegrasEnvioDocumentosArquivos)
				.WithOptional(e => e.TAB_RegrasEnvioDocumentos)
				.HasForeignKey(e => e.CodRegrasEnvioDocumentos)
				.WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_RegrasEnvioDocumentosClientes)
				.WithOptional(e => e.TAB_RegrasEnvioDocumentos)
				.HasForeignKey(e => e.CodRegrasEnvioDocumentos)
				.WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_RegrasEnvioDocumentosEmpresas)
				.WithOptional(e => e.TAB_RegrasEnvioDocumentos)
				.HasForeignKey(e => e.CodRegrasEnvioDocumentos)
				.WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_RegrasEnvioDocumentosNaturezas)
				.WithOptional(e => e.TAB_RegrasEnvioDocumentos)
				.HasForeignKey(e => e.CodRegrasEnvioDocumentos)
				.WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_RegrasEnvioDocumentosProdutos)
				.WithOptional(e => e.TAB_RegrasEnvioDocumentos)
				.HasForeignKey(e => e.CodRegrasEnvioDocumentos)
				.WillCascadeOnDelete(false);
			// Each HasMany has to name the inverse navigation that exists on its own child type.
			// If the pairing is wrong, EF infers a second, separate relationship instead of
			// reusing this foreign key.
			this.HasMany(e => e.TAB_RegrasEnvioDocumentosProdutosGrupos)
				.WithOptional(e => e.TAB_RegrasEnvioDocumentos)
				.HasForeignKey(e => e.CodRegrasEnvioDocumentos)
				.WillCascadeOnDelete(false);
		}
	}
	#endregion TAB_RegrasEnvioDocumentos
	#region TAB_RegrasEnvioDocumentosArquivos
	/// <summary>
	/// The child maps carry only the table name and key. Their link to the rule is declared once in
	/// the parent map above, so any change to the foreign key belongs there.
	/// </summary>
	internal class TAB_RegrasEnvioDocumentosArquivosMap : EntityTypeConfiguration<TAB_RegrasEnvioDocumentosArquivos>
	{
		public TAB_RegrasEnvioDocumentosArquivosMap()
		{
			ToTable("TAB_RegrasEnvioDocumentosArquivos");
			// Primary Key
			HasKey(s => s.Cod);
		}
	}
	#endregion TAB_RegrasEnvioDocumentosArquivos
	#region TAB_RegrasEnvioDocumentosClientes
	internal class TAB_RegrasEnvioDocumentosClientesMap : EntityTypeConfiguration<TAB_RegrasEnvioDocumentosClientes>
	{
		public TAB_RegrasEnvioDocumentosClientesMap()
		{
			ToTable("TAB_RegrasEnvioDocumentosClientes");
			// Primary Key
			HasKey(s => s.Cod);
		}
	}
	#endregion TAB_RegrasEnvioDocumentosClientes
	#region TAB_RegrasEnvioDocumentosEmpresas
	internal class TAB_RegrasEnvioDocumentosEmpresasMap : EntityTypeConfiguration<TAB_RegrasEnvioDocumentosEmpresas>
	{
		public TAB_RegrasEnvioDocumentosEmpresasMap()
		{
			ToTable("TAB_RegrasEnvioDocumentosEmpresas");
			// Primary Key
			HasKey(s => s.Cod);
		}
	}
	#endregion TAB_RegrasEnvioDocumentosEmpresas
	#region TAB_RegrasEnvioDocumentosNaturezas
	internal class TAB_RegrasEnvioDocumentosNaturezasMap : EntityTypeConfiguration<TAB_RegrasEnvioDocumentosNaturezas>
	{
		public TAB_RegrasEnvioDocumentosNaturezasMap()
		{
			ToTable("TAB_RegrasEnvioDocumentosNaturezas");
			// Primary Key
			HasKey(s => s.Cod);
		}
	}
	#endregion TAB_RegrasEnvioDocumentosNaturezas
	#region TAB_RegrasEnvioDocumentosProdutos
	internal class TAB_RegrasEnvioDocumentosProdutosMap : EntityTypeConfiguration<TAB_RegrasEnvioDocumentosProdutos>
	{
		public TAB_RegrasEnvioDocumentosProdutosMap()
		{
			ToTable("TAB_RegrasEnvioDocumentosProdutos");
			// Primary Key
			HasKey(s => s.Cod);
		}
	}
	#endregion TAB_RegrasEnvioDocumentosProdutos
}
