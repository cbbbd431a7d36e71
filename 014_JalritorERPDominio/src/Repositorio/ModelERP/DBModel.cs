/*
 * Entity Framework 6 fluent mappings that tell the model builder how each entity type is stored:
 * its table, its key, its one-to-many relationships and the exact SQL type of some numeric and
 * text columns. Every configuration here keys its entity on the property Cod and maps it to a
 * table of the same name as the type. Every relationship turns cascade delete off, so deleting a
 * parent row does not delete the rows that reference it. The classes share no state; each applies
 * its rules in its constructor, and they take effect once added to the model builder's
 * configurations.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	/// <summary>
	/// The origin link is optional, so CodAgendamentoEntregaItensOrigem is a nullable key and an
	/// item may have no origin, while the items listed in TAB_AgendamentoEntregaItens_Origens point
	/// back through that key. Quantidade and Reagendado become decimal(9,2): nine digits in all,
	/// two after the point, so the largest value that fits is 9999999.99.
	/// </summary>
	internal class TAB_AgendamentoEntregaItensMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_AgendamentoEntregaItens>
	{
		public TAB_AgendamentoEntregaItensMap()
		{
			// Primary Key
			this.HasKey(s => s.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_AgendamentoEntregaItens");

			// Relationships
			this.HasMany(e => e.TAB_AgendamentoEntregaItens_Origens)
				.WithOptional(e => e.TAB_AgendamentoEntregaItens_Origem)
				.HasForeignKey(e => e.CodAgendamentoEntregaItensOrigem)
				.WillCascadeOnDelete(false);

			// Precision
			this.Property(e => e.Quantidade)
   .HasPrecision(9, 2)
   .HasColumnType("decimal");

			// Precision
			this.Property(e => e.Reagendado)
   .HasPrecision(9, 2)
   .HasColumnType("decimal");
		}
	}

	/// <summary>
	/// The relationship is required, so every item must carry a non-null CodAgendamentoEntregas.
	/// Because cascade is off, the foreign key constraint refuses to delete a delivery row while
	/// items still reference it; those items have to be removed or moved first.
	/// </summary>
	internal class TAB_AgendamentoEntregasMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_AgendamentoEntregas>
	{
		public TAB_AgendamentoEntregasMap()
		{
			// Primary Key
			this.HasKey(s => s.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_AgendamentoEntregas");

			// Relationships
			this.HasMany(e => e.TAB_AgendamentoEntregaItens)
				.WithRequired(e => e.TAB_AgendamentoEntregas)
				.HasForeignKey(e => e.CodAgendamentoEntregas)
				.WillCascadeOnDelete(false);
		}
	}

	/// <summary>
	/// Only the key and table are set, so every other column and relationship of this entity
	/// follows Entity Framework's conventions.
	/// </summary>
	internal class TAB_AgendamentoFeriasFuncionariosMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_AgendamentoFeriasFuncionarios>
	{
		public TAB_AgendamentoFeriasFuncionariosMap()
		{
			// Primary Key
			this.HasKey(s => s.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_AgendamentoFeriasFuncionarios");
		}
	}

	/// <summary>
	/// The principal side of two relationships: deliveries must reference a type, while product
	/// groups may reference one as their default.
	/// </summary>
	internal class TAB_AgendamentoEntregaTiposMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_AgendamentoEntregaTipos>
	{
		public TAB_AgendamentoEntregaTiposMap()
		{
			// Primary Key
			this.HasKey(s => s.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_AgendamentoEntregaTipos");

			// Relationships
			this.HasMany(e => e.TAB_AgendamentoEntregas)
				.WithRequired(e => e.TAB_AgendamentoEntregaTipos)
				.HasForeignKey(e => e.CodAgendamentoEntregaTipos)
				.WillCascadeOnDelete(false);

			// WithOptional makes CodAgendamentoEntregaTiposPadrao nullable, so a product group can
			// exist with no default type, and with cascade off, deleting a type leaves its groups
			// in place.
			this.HasMany(e => e.TAB_ProdutosGrupos)
				.WithOptional(e => e.TAB_AgendamentoEntregaTipos_Padrao)
				.HasForeignKey(e => e.CodAgendamentoEntregaTiposPadrao)
				.WillCascadeOnDelete(false);
		}
	}
	internal class TAB_AplicacoesMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_Aplicacoes>
	{
		public TAB_AplicacoesMap()
		{
			// Primary Key
			this.HasKey(s => s.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_Aplicacoes");
		}
	}

	internal class TAB_AurynPendenciasCheckListObjetosMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_AurynPendenciasCheckListObjetos>
	{
		public TAB_AurynPendenciasCheckListObjetosMap()
		{
			// Primary Key
			this.HasKey(s => s.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_AurynPendenciasCheckListObjetos");
		}
	}

	internal class TAB_AurynConfiguracoesCheckListObjetosMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_AurynConfiguracoesCheckListObjetos>
	{
		public TAB_AurynConfiguracoesCheckListObjetosMap()
		{
			// Primary Key
			this.HasKey(s => s.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_AurynConfiguracoesCheckListObjetos");
		}
	}


	/// <summary>
	/// Each checklist configuration object must reference one of these rows through
	/// CodAurynCamposJSON, which is why that relationship is declared required here.
	/// </summary>
	internal class TAB_AurynCamposJSONMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_AurynCamposJSON>
	{
		public TAB_AurynCamposJSONMap()
		{
			// Primary Key
			this.HasKey(s => s.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_AurynCamposJSON");

			// Relationships
			this.HasMany(e => e.TAB_AurynConfiguracoesCheckListObjetos)
				.WithRequired(e => e.TAB_AurynCamposJSON)
				.HasForeignKey(e => e.CodAurynCamposJSON)
				.WillCascadeOnDelete(false);
		}
	}

	internal class TAB_AurynClientesMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_AurynClientes>
	{
		public TAB_AurynClientesMap()
		{
			// Primary Key
			this.HasKey(s => s.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_AurynClientes");
		}
	}

	internal class TAB_AurynConfiguracoesMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_AurynConfiguracoes>
	{
		public TAB_AurynConfiguracoesMap()
		{
			// Primary Key
			this.HasKey(s => s.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_AurynConfiguracoes");
		}
	}

	/// <summary>
	/// Both dependent types use a key property named CodAurynPendencias, each in its own table, and
	/// both links are required, so neither products nor checklist objects can be saved without a
	/// parent pending row.
	/// </summary>
	internal class TAB_AurynPendenciasMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_AurynPendencias>
	{
		public TAB_AurynPendenciasMap()
		{
			// Primary Key
			this.HasKey(s => s.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_AurynPendencias");

			// Relationships
			this.HasMany(e => e.TAB_AurynPendenciasProdutos)
				.WithRequired(e => e.TAB_AurynPendencias)
				.HasForeignKey(e => e.CodAurynPendencias)
				.WillCascadeOnDelete(false);

			// Relationships
			this.HasMany(e => e.TAB_AurynPendenciasCheckListObjetos)
				.WithRequired(e => e.TAB_AurynPendencias)
				.HasForeignKey(e => e.CodAurynPendencias)
				.WillCascadeOnDelete(false);
		}
	}

	internal class TAB_AurynPendenciasProdutosMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_AurynPendenciasProdutos>
	{
		public TAB_AurynPendenciasProdutosMap()
		{
			// Primary Key
			this.HasKey(s => s.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_AurynPendenciasProdutos");
		}
	}

	internal class TAB_AurynProdutosMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_AurynProdutos>
	{
		public TAB_AurynProdutosMap()
		{
			// Primary Key
			this.HasKey(s => s.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_AurynProdutos");
		}
	}

	internal class TAB_BancosCertificadosMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_BancosCertificados>
	{
		public TAB_BancosCertificadosMap()
		{
			// Primary Key
			this.HasKey(s => s.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_BancosCertificados");
		}
	}

	/// <summary>
	/// Maps only the key and table; unlike most maps here, this class is public.
	/// </summary>
	public class TAB_BandeirasCartaoEmpresasMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_BandeirasCartaoEmpresas>
	{
		public TAB_BandeirasCartaoEmpresasMap()
		{
			// Primary Key
			this.HasKey(x => x.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_BandeirasCartaoEmpresas");
		}
	}

	public class TAB_BandeirasCartaoTaxasCreditoMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_BandeirasCartaoTaxasCredito>
	{
		public TAB_BandeirasCartaoTaxasCreditoMap()
		{
			// Primary Key
			this.HasKey(x => x.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_BandeirasCartaoTaxasCredito");
		}
	}

	internal class TAB_BancosEmpresasMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_BancosEmpresas>
	{
		public TAB_BancosEmpresasMap()
		{
			// Primary Key
			this.HasKey(s => s.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_BancosEmpresas");
		}
	}

	internal class TAB_CentrosCustoSubCentrosCustoMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_CentrosCustoSubCentrosCusto>
	{
		public TAB_CentrosCustoSubCentrosCustoMap()
		{
			// Primary Key
			this.HasKey(s => s.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_CentrosCustoSubCentrosCusto");
		}
	}

	/// <summary>
	/// CodCheques is optional, so a file row may exist without a cheque. Valor uses the SQL money
	/// type with precision (19,4): it keeps four decimal places, so 12.3456 is stored as is, within
	/// money's range of about plus or minus 922 trillion.
	/// </summary>
	internal class TAB_ChequesMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_Cheques>
	{
		public TAB_ChequesMap()
		{
			// Primary Key
			this.HasKey(s => s.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_Cheques");

			// Relationships
			this.HasMany(e => e.TAB_ChequesArquivos)
				.WithOptional(e => e.TAB_Cheques)
				.HasForeignKey(e => e.CodCheques)
				.WillCascadeOnDelete(false);

			// Precision
			this.Property(s => s.Valor)
			   .HasPrecision(19, 4)
			   .HasColumnType("money");
		}
	}

	/// <summary>
	/// AnoMes is limited to 6 characters and CodigoCreditoApuracao to 8; Entity Framework
	/// validation rejects longer strings on save. ValorParcela gets precision (15,2), leaving 13
	/// digits before the point, so its largest value is 9999999999999.99; no column type is forced,
	/// so the provider's default decimal type applies.
	/// </summary>
	internal class TAB_CIAPDepreciacoesMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_CIAPDepreciacoes>
	{
		public TAB_CIAPDepreciacoesMap()
		{
			// Primary Key
			this.HasKey(s => s.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_CIAPDepreciacoes");

			// Attribute AnoMes
			this.Property(e => e.AnoMes)
				.HasMaxLength(6);

			// Attribute CodigoCreditoApuracao
			this.Property(e => e.CodigoCreditoApuracao)
				.HasMaxLength(8);

			// Precision
			this.Property(e => e.ValorParcela)
				.HasPrecision(15, 2);
		}
	}

	#region TAB_OrdemCompraAprovadoresStatus

	/// <summary>
	/// Only the key and table are set here; the link from each status row to its approver is
	/// declared from the principal side in the map that follows.
	/// </summary>
	internal class TAB_OrdemCompraAprovadoresStatusMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_OrdemCompraAprovadoresStatus>
	{
		public TAB_OrdemCompraAprovadoresStatusMap()
		{
			// Primary Key
			this.HasKey(x => x.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_OrdemCompraAprovadoresStatus");
		}
	}

	#endregion TAB_OrdemCompraAprovadoresStatus

	#region TAB_GruposAprovacoesFaixasValoresAprovadores

	/// <summary>
	/// Each status row must reference an approver row through
	/// CodGruposAprovacoesFaixasValoresAprovadores, the inverse navigation being
	/// TAB_GruposAprovacoesFixasValoresAprovadores; with cascade off, an approver cannot be deleted
	/// while status rows still point at it.
	/// </summary>
	internal class TAB_GruposAprovacoesFaixasValoresAprovadoresMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_GruposAprovacoesFaixasValoresAprovadores>
	{
		public TAB_GruposAprovacoesFaixasValoresAprovadoresMap()
		{
			// Primary Key
			this.HasKey(x => x.Cod);

			// Table & Column Mappings
			this.ToTable("TAB_GruposAprovacoesFaixasValoresAprovadores");

			// Relationships
			this.HasMany(e => e.TAB_OrdemCompraAprovadoresStatus)
				.WithRequired(e => e.TAB_GruposAprovacoesFixasValoresAprovadores)
				.HasForeignKey(e => e.CodGruposAprovacoesFaixasValoresAprovadores)
				.WillCascadeOnDelete(false);
		}
	}

	#endregion TAB_GruposAprovacoesFaixasValoresAprovadores
}
