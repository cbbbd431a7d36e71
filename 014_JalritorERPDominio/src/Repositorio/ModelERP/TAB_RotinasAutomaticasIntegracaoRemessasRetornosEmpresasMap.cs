/*
 * Entity Framework 6 fluent configurations map entity classes to database tables and one view.
 * Each constructor names the table, sets the primary key and, for some parents, declares
 * one-to-many relationships with explicit foreign keys and cascade delete turned off. The classes
 * share no state and each one only records mapping rules, which take effect once it is added to a
 * model builder's configurations.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Child of the routine table; its relationship to that parent is declared from the parent side
    /// below, so this class only sets table and key.
    /// </summary>
    internal class TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresasMap : EntityTypeConfiguration<TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas>
    {
        public TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresasMap()
        {
            // Primary Key
            this.ToTable("TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas");
            this.HasKey(s => s.Cod);
        }
    }

    internal class TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancosMap : EntityTypeConfiguration<TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos>
    {
        public TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancosMap()
        {
            // Primary Key
            this.ToTable("TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos");
            this.HasKey(s => s.Cod);
        }
    }

    /// <summary>
    /// Parent routine table; both child tables point back to it through a column named
    /// CodRotinasAutomaticasIntegracaoRemessasRetornos.
    /// </summary>
    internal class TAB_RotinasAutomaticasIntegracaoRemessasRetornosMap : EntityTypeConfiguration<TAB_RotinasAutomaticasIntegracaoRemessasRetornos>
    {
        public TAB_RotinasAutomaticasIntegracaoRemessasRetornosMap()
        {
            // Primary Key
            this.ToTable("TAB_RotinasAutomaticasIntegracaoRemessasRetornos");
            this.HasKey(s => s.Cod);

            // WithRequired makes the child's foreign key non-nullable, and disabling cascade means
            // the database rejects deleting a parent that still has children: deleting routine Cod
            // 5 fails while any bank row holds 5, so children must be removed first.
            this.HasMany(e => e.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos)
                .WithRequired(e => e.TAB_RotinasAutomaticasIntegracaoRemessasRetornos)
                .HasForeignKey(e => e.CodRotinasAutomaticasIntegracaoRemessasRetornos)
                .WillCascadeOnDelete(false);
            
            // Same rule as the bank children: routine rows with company rows attached cannot be
            // deleted until those rows are gone.
            this.HasMany(e => e.TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas)
               .WithRequired(e => e.TAB_RotinasAutomaticasIntegracaoRemessasRetornos)
               .HasForeignKey(e => e.CodRotinasAutomaticasIntegracaoRemessasRetornos)
               .WillCascadeOnDelete(false);
        }
    }

    internal class VIEW_TiposEstoqueMap : EntityTypeConfiguration<VIEW_TiposEstoque>
    {
        public VIEW_TiposEstoqueMap()
        {
            // Primary Key
            this.ToTable("VIEW_TiposEstoque");
            // A view has no primary key of its own, so the pair Cod and Descricao serves as the
            // entity key; rows sharing both values would be tracked as a single entity by the
            // context.
            this.HasKey(s => new { s.Cod, s.Descricao });
        }
    }

    internal class TAB_AssinaturasEletronicasConfiguracoesMap : EntityTypeConfiguration<TAB_AssinaturasEletronicasConfiguracoes>
    {
        public TAB_AssinaturasEletronicasConfiguracoesMap()
        {
            this.ToTable("TAB_AssinaturasEletronicasConfiguracoes");
            this.HasKey(s => s.Cod);

            // Both child collections use the same foreign key column name on their own tables, and
            // both relationships are required with no cascade, so a configuration row can only be
            // deleted after its DePara and message rows.
            this.HasMany(e => e.TAB_AssinaturasEletronicasDePara)
                .WithRequired(e => e.TAB_AssinaturasEletronicasConfiguracoes)
                .HasForeignKey(e => e.CodAssinaturasEletronicasConfiguracoes)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_AssinaturasEletronicasConfiguracoesMensagens)
                .WithRequired(e => e.TAB_AssinaturasEletronicasConfiguracoes)
                .HasForeignKey(e => e.CodAssinaturasEletronicasConfiguracoes)
                .WillCascadeOnDelete(false);

        }
    }

    internal class TAB_AssinaturasEletronicasDocumentosMap : EntityTypeConfiguration<TAB_AssinaturasEletronicasDocumentos>
    {
        public TAB_AssinaturasEletronicasDocumentosMap()
        {
            // Primary Key
            this.ToTable("TAB_AssinaturasEletronicasDocumentos");
            // Key order follows the anonymous type, so DbSet.Find expects CodDocumentoOrigem first
            // and TipoDocumentoOrigem second.
            this.HasKey(s => new { s.CodDocumentoOrigem, s.TipoDocumentoOrigem });

            // Pinning the column names keeps the key columns fixed even if the properties are
            // later renamed.
            this.Property(s => s.CodDocumentoOrigem)
                .HasColumnName("CodDocumentoOrigem");

            this.Property(s => s.TipoDocumentoOrigem)
                .HasColumnName("TipoDocumentoOrigem");

        }
    }

    internal class TAB_AssinaturasEletronicasDocumentosSolicitacoesMap : EntityTypeConfiguration<TAB_AssinaturasEletronicasDocumentosSolicitacoes>
    {
        public TAB_AssinaturasEletronicasDocumentosSolicitacoesMap()
        {
            // Primary Key
            this.ToTable("TAB_AssinaturasEletronicasDocumentosSolicitacoes");
            this.HasKey(s => s.Cod);

            // These calls set no facets, so each property keeps the default conventions for its
            // type.
            this.Property(s => s.Cod);
            this.Property(s => s.NumSolicitacao);
            this.Property(s => s.Situacao);
            this.Property(s => s.XML);
            this.Property(s => s.CodAssinaturasEletronicasDocumentos);
            this.Property(s => s.TipoDocumentoOrigem);
            this.Property(s => s.CodAssinaturasEletronicasDePara);
        }
    }

    /// <summary>
    /// Only table and key are configured; all other columns follow naming conventions.
    /// </summary>
    internal class TAB_BancosWebhooksMap : EntityTypeConfiguration<TAB_BancosWebhooks>
    {
        public TAB_BancosWebhooksMap()
        {
            this.ToTable("TAB_BancosWebhooks");
            this.HasKey(s => s.Cod);
        }
    }

    internal class TAB_PixConfirmadoWebhookMap : EntityTypeConfiguration<TAB_PixConfirmadoWebhook>
    {
        public TAB_PixConfirmadoWebhookMap()
        {
            this.ToTable("TAB_PixConfirmadoWebhook");
            this.HasKey(s => s.Cod);
        }
    }

    internal class TAB_ClientesAtividadesIntegracoesMap : EntityTypeConfiguration<TAB_ClientesAtividadesIntegracoes>
    {
        public TAB_ClientesAtividadesIntegracoesMap()
        {
            this.ToTable("TAB_ClientesAtividadesIntegracoes");
            this.HasKey(s => s.Cod);
        }
    }
	
	 /// <summary>
	 /// Mapped only by table name and key Cod, with no relationships declared here.
	 /// </summary>
	 internal class TAB_ComexProcessosArmazenagemContainerMap : EntityTypeConfiguration<TAB_ComexProcessosArmazenagemContainer>
    {
        public TAB_ComexProcessosArmazenagemContainerMap()
        {
            this.ToTable("TAB_ComexProcessosArmazenagemContainer");
            this.HasKey(s => s.Cod);
        }
    }
	
	internal class TAB_ComexPortosMap : EntityTypeConfiguration<TAB_ComexPortos>
    {
        public TAB_ComexPortosMap()
        {
            this.ToTable("TAB_ComexPortos");
            this.HasKey(s => s.Cod);

            // Each collection is paired with its own inverse navigation and foreign key, so the
            // departure and arrival relationships stay separate instead of being inferred by
            // convention.
            this.HasMany(c => c.TAB_ComexPortos_Embarque)
               .WithOptional(e => e.TAB_ComexPortos_Embarque)
               .HasForeignKey(e => e.CodComexPortosEmbarque)
             .WillCascadeOnDelete(false);

            // WithOptional makes CodComexPortosChegada nullable, so a child row may have no
            // arrival port; without cascade, a port still referenced by either column cannot be
            // deleted.
            this.HasMany(c => c.TAB_ComexPortos_Chegada)
               .WithOptional(e => e.TAB_ComexPortos_Chegada)
               .HasForeignKey(e => e.CodComexPortosChegada)
             .WillCascadeOnDelete(false);
        }
    }
	
	internal class TAB_ComexProcessosDespesasProdutosRateioMap : EntityTypeConfiguration<TAB_ComexProcessosDespesasProdutosRateio>
    {
        public TAB_ComexProcessosDespesasProdutosRateioMap()
        {
            this.ToTable("TAB_ComexProcessosDespesasProdutosRateio");
            this.HasKey(s => s.Cod);
        }
    }
    /// <summary>
    /// Same table-and-key mapping as the others, written without the this qualifier.
    /// </summary>
    internal class TAB_ConciliadorasCartoesExtratosMap : EntityTypeConfiguration<TAB_ConciliadorasCartoesExtratos>
    {
        public TAB_ConciliadorasCartoesExtratosMap()
        {
            //Primary key
            ToTable("TAB_ConciliadorasCartoesExtratos");
            HasKey(s => s.Cod);
        }
    }

    internal class TAB_FinanceiroDreMap : EntityTypeConfiguration<TAB_FinanceiroDre>
    {
        public TAB_FinanceiroDreMap()
        {
            this.ToTable("TAB_FinanceiroDre");
            this.HasKey(s => s.Cod);

            // Optional relationship: indicators may have a null CodFinanceiroDre, but a DRE row
            // still referenced by any indicator cannot be deleted.
            this.HasMany(e => e.TAB_IndicadoresNew)
                .WithOptional(e => e.TAB_FinanceiroDre)
                .HasForeignKey(e => e.CodFinanceiroDre)
              .WillCascadeOnDelete(false);
        }
    }

    internal class TAB_FinanceiroTipoDocumentosMap : EntityTypeConfiguration<TAB_FinanceiroTipoDocumentos>
    {
        public TAB_FinanceiroTipoDocumentosMap()
        {
            this.ToTable("TAB_FinanceiroTipoDocumentos");
            this.HasKey(s => s.Cod);

            // Comex expenses may leave the document type empty, while the two
            // advance-configuration relationships below require one.
            this.HasMany(e => e.TAB_ComexDespesas)
                .WithOptional(e => e.TAB_FinanceiroTipoDocumentos)
                .HasForeignKey(e => e.CodFinanceiroTipoDocumento)
              .WillCascadeOnDelete(false);

            // Required and non-cascading, so a document type used by any advance configuration
            // cannot be deleted.
            this.HasMany(e => e.TAB_FinanceiroAdiantamentosConfiguracoes)
                .WithRequired(e => e.TAB_FinanceiroTipoDocumentos)
                .HasForeignKey(e => e.CodFinanceiroTipoDocumentos)
                .WillCascadeOnDelete(false);

            // Kept apart from the previous relationship by its own navigation pair and foreign key
            // column CodFinanceiroTipoDocumentosFormaPagamento, which is also required.
            this.HasMany(e => e.TAB_FinanceiroAdiantamentosConfiguracoesFormaPagamento)
                .WithRequired(e => e.TAB_FinanceiroTipoDocumentosFormaPagamento)
                .HasForeignKey(e => e.CodFinanceiroTipoDocumentosFormaPagamento)
                .WillCascadeOnDelete(false);
        }
    }

    /// <summary>
    /// Table-and-key mapping only; any links to other entities come from conventions.
    /// </summary>
    internal class TAB_NotasAssinaturasMap : EntityTypeConfiguration<TAB_NotasAssinaturas>
    {
        public TAB_NotasAssinaturasMap()
        {
            this.ToTable("TAB_NotasAssinaturas");
            this.HasKey(s => s.Cod);
        }
    }

    /// <summary>
    /// Mapped with key Cod and no explicit relationships.
    /// </summary>
    internal class TAB_ConfiguradorEnvioMensagemDeParaTemplateMap : EntityTypeConfiguration<TAB_ConfiguradorEnvioMensagemDeParaTemplate>
    {
        public TAB_ConfiguradorEnvioMensagemDeParaTemplateMap()
        {
            this.ToTable("TAB_ConfiguradorEnvioMensagemDeParaTemplate");
            this.HasKey(s => s.Cod);
        }
    }

    internal class TAB_RotinasAutomaticasAlertaFinanceiroDeParaMap : EntityTypeConfiguration<TAB_RotinasAutomaticasAlertaFinanceiroDePara>
    {
        public TAB_RotinasAutomaticasAlertaFinanceiroDeParaMap()
        {
            this.ToTable("TAB_RotinasAutomaticasAlertaFinanceiroDePara");
            this.HasKey(s => s.Cod);
        }
    }

    /// <summary>
    /// Last mapping here; like the simple ones above, it only sets table and key.
    /// </summary>
    internal class TAB_TemplatesMensagensProvedoresMap : EntityTypeConfiguration<TAB_TemplatesMensagensProvedores>
    {
        public TAB_TemplatesMensagensProvedoresMap()
        {
            this.ToTable("TAB_TemplatesMensagensProvedores");
            this.HasKey(s => s.Cod);
        }
    }
}
