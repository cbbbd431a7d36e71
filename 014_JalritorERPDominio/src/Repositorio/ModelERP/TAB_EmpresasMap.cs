/*
 * Uses the Entity Framework 6 fluent API to describe how the TAB_Empresas entity maps to its SQL
 * Server table. It sets the table name, the primary key Cod, the precision and column types of tax
 * rate and amount fields, and the one-to-many links from a company to its dependent records. All
 * of this runs in the constructor and takes effect only when an instance is added to a
 * DbModelBuilder's configurations while the model is built. Each link names the collection on the
 * company, the inverse navigation on the dependent, and the dependent's foreign key column, and
 * every link here turns cascade delete off.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    /// <summary>
    /// The class has no access modifier, so it is internal.
    /// EntityTypeConfiguration&lt;TAB_Empresas&gt; collects the rules registered in the constructor
    /// and applies them to that entity type only.
    /// </summary>
    class TAB_EmpresasMap:EntityTypeConfiguration<TAB_Empresas> {

        /// <summary>
        /// The constructor is the only member. EF reads the rules it registers when the model is
        /// built, and every foreign key named below pairs with the key Cod set here.
        /// </summary>
        public TAB_EmpresasMap() {

            //  Tabela
            this.ToTable("TAB_Empresas");

            //  Chave Primária
            this.HasKey( s=>s.Cod );

            //  Definições de colunas
            this.Property(e => e.IRRF).HasPrecision(19, 4).HasColumnType("money");
            // SQL Server money is fixed-point with four decimal places, matching precision 19 and
            // scale 4, the same as IRRF above. An ISSQN value of 2.5 is stored as 2.5000, and
            // 0.12345 cannot keep its fifth decimal digit.
            this.Property(e => e.ISSQN).HasPrecision(19, 4).HasColumnType("money");
            this.Property(e => e.AliquotaPIS).HasPrecision(19, 4).HasColumnType("money");
            this.Property(e => e.AliquotaCOFINS).HasPrecision(19, 4).HasColumnType("money");
            // Precision 4 with scale 2 leaves two digits before the decimal point, so the column
            // holds values up to 99.99. A rate of 0.65 fits, but 100 does not, and the save fails.
            this.Property(e => e.AliquotaPISRetencao).HasPrecision(4, 2);
            this.Property(e => e.AliquotaCOFINSRetencao).HasPrecision(4, 2);
            // The Simples Nacional rate uses the money layout again rather than the (4,2) of the
            // two retention rates above, so it keeps four decimal places.
            this.Property(e => e.AliquotaSimplesNacional).HasPrecision(19, 4).HasColumnType("money");
            this.Property(e => e.INSS).HasPrecision(19, 4).HasColumnType("money");
            // Precision 8 and scale 5 give three integer digits and five decimals, so values up to
            // 999.99999 fit. A value of 12.345678 cannot keep its sixth decimal digit.
            this.Property(e => e.TaxaUPF).HasPrecision(8, 5);
            this.Property(e => e.AliquotaCSLL).HasPrecision(19, 4).HasColumnType("money");
            // Precision 5 and scale 2 allow up to 999.99, so a participation of 100.00 fits with
            // two decimals.
            this.Property(e => e.PercentualParticipacaoExploracaoImovel).HasPrecision(5, 2);
            // The string column is limited to eight characters. EF validation on save rejects a
            // longer value, and schema generation uses the same length.
            this.Property( e => e.CodigoAjusteApuracaoDebitoFCPICMS ).HasMaxLength( 8 );

            // Relacionamentos Um (1) para Muitos (*)
            this.HasMany(e => e.TAB_AurynConfiguracoes).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            // This link differs from the others: it uses the inverse navigation TAB_EmpresasFotos
            // and the foreign key CodEmpresasFotos instead of TAB_Empresas and CodEmpresas. The
            // dependent side therefore reaches the company through its own column and navigation,
            // separate from any CodEmpresas link.
            this.HasMany(e => e.TAB_AurynConfiguracoes_Fotos).WithRequired(e => e.TAB_EmpresasFotos).HasForeignKey(e => e.CodEmpresasFotos).WillCascadeOnDelete(false);
            // WithOptional makes CodEmpresas nullable on the dependent, so a bank row may have no
            // company. With cascade off, deleting a company makes EF set CodEmpresas to null on
            // rows loaded in the context. Rows that are not loaded keep the value, and the
            // database refuses the delete.
            this.HasMany(e => e.TAB_Bancos).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_CondicoesEmpresas).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            // WithRequired makes CodEmpresas a non-nullable foreign key, so every row must point
            // at a company. With cascade off, EF neither deletes these rows nor nulls their key. A
            // company that still has any of them cannot be deleted until they are removed or moved
            // to another company.
            this.HasMany(e => e.TAB_ConhecimentosTransporteDestinados).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_CentrosCustoEmpresa).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ClientesOcorrencias).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ComexProcessos).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ComprasItensFaltantes).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_Configuracao).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ConfiguradorEnvioMensagem).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ConfiguradorGraosSafrasBloqueio).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            // Numbering configuration rows are required per company, while TAB_NumeracaoDocumentos
            // further down is optional. A numbering row must carry CodEmpresas, but a document
            // numbering row may leave it null.
            this.HasMany(e => e.TAB_ConfiguradorNumeracoes).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_Contabilidade).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_Contratos).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_Cotacoes).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ECommerce).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_EFDICMS_1601).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ECommerceEmpresasEstoquePortal).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_EmpresasAutorizadosDownloadDocumentosEletronicos).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRural).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_EmpresasNaturezaOperacao).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_FinanceiroBancosCaixaFechamento).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            // Financial titles use the optional form. A title whose CodEmpresas is null belongs to
            // no company's TAB_FinanceiroTitulos collection and is found only by querying the
            // titles directly.
            this.HasMany(e => e.TAB_FinanceiroTitulos).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ICMGuias).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ICMApuracao).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ICMApuracaoFCPDIFAL).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ICMSTApuracao).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_Impressoras).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            // Kardex rows are required, so stock movement history blocks deleting its company as
            // long as any row refers to it.
            this.HasMany(e => e.TAB_Kardex).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_LocalArmazenamento).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_Moega).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            // Notes are required, so each note row's CodEmpresas must hold the Cod of an existing
            // company when it is saved.
            this.HasMany(e => e.TAB_Notas).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_NumeracaoDocumentos).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_OrdensServicosNew).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_PedidosConfiguradorCopia).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ProcessoClassificacaoSementes).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_Producao).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_Producoes).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ProducoesSementes).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ProdutosEstoque).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ProdutosFormacaoPrecos).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ProdutosICMS).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ProdutosICMSSTRetidoAnteriormente).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ProdutosPrecos).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ProdutosValorComercial).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ProdutosValorComercialMovimentacao).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_RegrasEnvioDocumentosEmpresas).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_RegrasICMSEmpresas).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_RegrasPisCofinsEmpresas).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_RegrasPisCofinsRetencao).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_RegrasPromocoesEmpresas).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            // Each required link like this one adds a non-nullable CodEmpresas column on its
            // dependent table, and the no-cascade rule leaves that column's rows untouched when a
            // company is deleted.
            this.HasMany(e => e.TAB_Reinf).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_Romaneios).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_RotinasAutomaticasGiver).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_SIGEPContratos).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_SementesTermoAditivo).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_SementesTermosConformidade).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_SIGEPPreListagemPostagem).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_SigiConfiguracoes).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            // Users are optional, so a user may have no company of its own. Rows in
            // TAB_UsuariosEmpresas on the next line must each name one. The two links are
            // configured independently and do not constrain each other.
            this.HasMany(e => e.TAB_Usuarios).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_UsuariosEmpresas).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_BancosEmpresas).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ProdutosPrecosTiposEmpresas).WithOptional(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_NotasDestinadas).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            // Collections with prefixed names follow the same pattern: the inverse navigation is
            // TAB_Empresas and the foreign key is CodEmpresas on the dependent, here in required
            // form.
            this.HasMany(e => e.rastreabilidade_TAB_InscricoesCampos).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.agro_TAB_AtividadesInsumos).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.agro_TAB_PropriedadesEmpresas).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.agro_TAB_Talhoes).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_FinanceiroBancosCaixaCego).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_FinanceiroRecibosPagamentosCartao ).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_RequisicoesCompras ).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas ).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
            // Bank certificates are optional, so a certificate row can exist without a company.
            // Deleting a company leaves such rows with a null key only if they are loaded in the
            // context at the time.
            this.HasMany(e => e.TAB_BancosCertificados ).WithOptional(e => e.TAB_Empresas).HasForeignKey (e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_RotinasAutomaticasFusion ).WithRequired(e => e.TAB_Empresas).HasForeignKey (e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_EmpresasInscricoesST ).WithRequired(e => e.TAB_Empresas).HasForeignKey (e => e.CodEmpresas).WillCascadeOnDelete(false);
            // Freight configuration and the electronic signature configuration below are optional.
            // Signature documents on the line after them are required, so a document must name a
            // company even when its configuration does not.
            this.HasMany(e => e.TAB_ConfiguradorFrete ).WithOptional(e => e.TAB_Empresas).HasForeignKey (e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_AssinaturasEletronicasConfiguracoes ).WithOptional(e => e.TAB_Empresas).HasForeignKey (e => e.CodEmpresas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_AssinaturasEletronicasDocumentos ).WithRequired(e => e.TAB_Empresas).HasForeignKey (e => e.CodEmpresas).WillCascadeOnDelete(false);
            // This link follows the shared pattern: required, keyed by CodEmpresas, cascade off.
            // Adding a new dependent collection means adding a line of the same shape here and
            // choosing WithRequired or WithOptional to match whether its CodEmpresas may be null.
            this.HasMany(e => e.TAB_TratamentosSementes).WithRequired(e => e.TAB_Empresas).HasForeignKey(e => e.CodEmpresas).WillCascadeOnDelete(false);
        }

    }
}
