/*
 * Configures how Entity Framework 6 maps TAB_RegrasAtribuicaoTabelasPreco, its child filter tables
 * and TAB_RegrasICMSCodigoAjusteFiscal to their tables. The parent map declares a one-to-many link
 * to each child on CodRegrasAtribuicaoTabelasPreco. Every link is required, so each child row must
 * reference an existing rule, and the child maps set only table and key.
 * TAB_RegrasICMSCodigoAjusteFiscal declares its link from the child side instead, toward
 * TAB_RegrasICMS. No relationship here cascades on delete, so a parent's child rows have to be
 * removed before the parent can be.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	#region TAB_RegrasAtribuicaoTabelasPreco
	internal class TAB_RegrasAtribuicaoTabelasPrecoMap : EntityTypeConfiguration<TAB_RegrasAtribuicaoTabelasPreco>
	{
		/// <summary>
		/// WithRequired makes the foreign key non-nullable, so a child cannot be saved without its
		/// rule. With cascade off, deleting a rule that still has children fails; this differs from
		/// the optional links configured for TAB_RegrasEnvioDocumentos.
		/// </summary>
		public TAB_RegrasAtribuicaoTabelasPrecoMap()
		{
			ToTable("TAB_RegrasAtribuicaoTabelasPreco");
			// Primary Key
			HasKey(s => s.Cod);

			//Relationships
			this.HasMany(e => e.TAB_RegrasAtribuicaoTabelasPrecoClientes)
				.WithRequired(e => e.TAB_RegrasAtribuicaoTabelasPreco)
				.HasForeignKey(e => e.CodRegrasAtribuicaoTabelasPreco)
				.WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal)
				.WithRequired(e => e.TAB_RegrasAtribuicaoTabelasPreco)
				.HasForeignKey(e => e.CodRegrasAtribuicaoTabelasPreco)
				.WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente)
				.WithRequired(e => e.TAB_RegrasAtribuicaoTabelasPreco)
				.HasForeignKey(e => e.CodRegrasAtribuicaoTabelasPreco)
				.WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_RegrasAtribuicaoTabelasPrecoUF)
				.WithRequired(e => e.TAB_RegrasAtribuicaoTabelasPreco)
				.HasForeignKey(e => e.CodRegrasAtribuicaoTabelasPreco)
				.WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_RegrasAtribuicaoTabelasPrecoSituacao)
				.WithRequired(e => e.TAB_RegrasAtribuicaoTabelasPreco)
				.HasForeignKey(e => e.CodRegrasAtribuicaoTabelasPreco)
				.WillCascadeOnDelete(false);
			// All six links use the same foreign-key column name, each on its own child table.
			// Adding another filter table means adding one more HasMany block here and a map that
			// sets its table and key.
			this.HasMany(e => e.TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos)
				.WithRequired(e => e.TAB_RegrasAtribuicaoTabelasPreco)
				.HasForeignKey(e => e.CodRegrasAtribuicaoTabelasPreco)
				.WillCascadeOnDelete(false);
		}
	}
	#endregion TAB_RegrasAtribuicaoTabelasPreco
	#region TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal
	internal class TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscalMap : EntityTypeConfiguration<TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal>
	{
		public TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscalMap()
		{
			ToTable("TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal");
			// Primary Key
			HasKey(s => s.Cod);
		}
	}
	#endregion TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal
	#region TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos
	internal class TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTiposMap : EntityTypeConfiguration<TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos>
	{
		public TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTiposMap()
		{
			ToTable("TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos");
			// Primary Key
			HasKey(s => s.Cod);
		}
	}
	#endregion TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos
	#region TAB_RegrasAtribuicaoTabelasPrecoSituacao
	internal class TAB_RegrasAtribuicaoTabelasPrecoSituacaoMap : EntityTypeConfiguration<TAB_RegrasAtribuicaoTabelasPrecoSituacao>
	{
		public TAB_RegrasAtribuicaoTabelasPrecoSituacaoMap()
		{
			ToTable("TAB_RegrasAtribuicaoTabelasPrecoSituacao");
			// Primary Key
			HasKey(s => s.Cod);
		}
	}
	#endregion TAB_RegrasAtribuicaoTabelasPrecoSituacao
	#region TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente
	internal class TAB_RegrasAtribuicaoTabelasPrecoCategoriaClienteMap : EntityTypeConfiguration<TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente>
	{
		public TAB_RegrasAtribuicaoTabelasPrecoCategoriaClienteMap()
		{
			ToTable("TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente");
			// Primary Key
			HasKey(s => s.Cod);
		}
	}
	#endregion TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente
	#region TAB_RegrasAtribuicaoTabelasPrecoUF
	internal class TAB_RegrasAtribuicaoTabelasPrecoUFMap : EntityTypeConfiguration<TAB_RegrasAtribuicaoTabelasPrecoUF>
	{
		public TAB_RegrasAtribuicaoTabelasPrecoUFMap()
		{
			ToTable("TAB_RegrasAtribuicaoTabelasPrecoUF");
			// Primary Key
			HasKey(s => s.Cod);
		}
	}
	#endregion TAB_RegrasAtribuicaoTabelasPrecoUF
	#region TAB_RegrasICMSCodigoAjusteFiscal
	internal class TAB_RegrasICMSCodigoAjusteFiscalMap : EntityTypeConfiguration<TAB_RegrasICMSCodigoAjusteFiscal>
	{
		/// <summary>
		/// The link is configured from the child side: HasRequired/WithMany describes the same
		/// relationship as HasMany/WithRequired on TAB_RegrasICMS. If that parent's map also
		/// configures it, both descriptions must agree on the key and the cascade setting, or
		/// building the model fails.
		/// </summary>
		public TAB_RegrasICMSCodigoAjusteFiscalMap()
		{
			ToTable("TAB_RegrasICMSCodigoAjusteFiscal");
			// Primary Key
			HasKey(s => s.Cod);

			//Relationships
			this.HasRequired(t => t.TAB_RegrasICMS)
				.WithMany(p => p.TAB_RegrasICMSCodigoAjusteFiscal)
				.HasForeignKey(t => t.CodRegrasICMS)
				.WillCascadeOnDelete(false);
		}
	}
	#endregion TAB_RegrasICMSCodigoAjusteFiscal
	#region TAB_RegrasAtribuicaoTabelasPrecoClientes
	/// <summary>
	/// Like the other filter maps, this one sets only table and key. Its required link to the rule
	/// comes from the TAB_RegrasAtribuicaoTabelasPreco map.
	/// </summary>
	internal class TAB_RegrasAtribuicaoTabelasPrecoClientesMap : EntityTypeConfiguration<TAB_RegrasAtribuicaoTabelasPrecoClientes>
	{
		public TAB_RegrasAtribuicaoTabelasPrecoClientesMap()
		{
			ToTable("TAB_RegrasAtribuicaoTabelasPrecoClientes");
			// Primary Key
			HasKey(s => s.Cod);
		}
	}
	#endregion TAB_RegrasAtribuicaoTabelasPrecoClientes
}
