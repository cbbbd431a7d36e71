/*
 * Maps the user entity TAB_Usuarios to its database table using the Entity Framework 6 fluent API.
 * It sets the table name, the key Cod, and two properties stored under differently named columns.
 * It also fixes the precision of one decimal field and defines the one-to-many links from a user
 * to every dependent entity listed here. Everything happens inside the constructor, and EF reads
 * it when it builds the model, so nothing here runs per query. Each link names the collection on
 * the user, the reference back, and the foreign key. Every link also turns cascade delete off, so
 * the database never removes dependent rows when a user is deleted.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity;
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;

    /// <summary>
    /// Being internal, this map can be used only inside its own assembly. Its settings apply only
    /// once an instance is added to a DbModelBuilder's Configurations. EF6 then caches the built
    /// model per context type, so a change here takes effect only after a rebuild and needs a
    /// matching change to the table schema.
    /// </summary>
    internal class TAB_UsuariosMap : EntityTypeConfiguration<TAB_Usuarios>
    {
        /// <summary>
        /// The constructor only records settings; EntityTypeConfiguration hands them to the model
        /// builder later, when the context first builds its model.
        /// </summary>
        public TAB_UsuariosMap()
        {
            // Primary Key
            this.ToTable("TAB_Usuarios");
            // Cod is the single key. Every HasForeignKey below holds a value of Cod, so changing
            // the key's type means changing the type of every foreign key property listed in this
            // constructor.
            this.HasKey(s => s.Cod);
            // The Senha property reads and writes the column SenhaNew, not a column named Senha.
            // Raw SQL must use SenhaNew, and renaming the property leaves the column name
            // unchanged.
            this.Property(p => p.Senha).HasColumnName("SenhaNew");
            // Same redirection for SenhaLiberacao, which is stored in SenhaLiberacaoNew. LINQ
            // queries use the property name, and EF translates it to this column.
            this.Property(p => p.SenhaLiberacao).HasColumnName("SenhaLiberacaoNew");

            // Stored as decimal(5,2) instead of EF6's default decimal(18,2). That allows three
            // digits before the point and two after, so 999.99 is the largest value and 1000 does
            // not fit.
            this.Property(e => e.PercentualDescontoMaximoSenhaLiberacao).HasPrecision(5, 2);

            // Relationships
            this.HasMany(e => e.TAB_Acessos)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // Each block follows one shape. HasMany names the collection on the user, and
            // WithRequired or WithOptional names the reference back and decides whether the
            // dependent may exist without a user. HasForeignKey names the property holding Cod,
            // and cascade is off. EF6 conventions would look for keys named Cod, TAB_UsuariosCod
            // or navigation name plus Cod, none of which match CodUsuarios, so the explicit
            // HasForeignKey is what links the key. This link is optional, so CodUsuarios must be a
            // nullable property.
            this.HasMany(e => e.TAB_ClientesCpfCnpjAutorizadosDowloadDFe)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // Optional again, so rows in TAB_ChequesArquivos may hold null in CodUsuarios. With
            // cascade off, the database never deletes them along with a user.
            this.HasMany(e => e.TAB_ChequesArquivos)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // The key here is CodUsuariosUltimaAlteracao and the reference back is
            // TAB_Usuarios_UsuarioUltimaAlteracao. The lambdas are checked at compile time, so
            // renaming either property on the dependent breaks the build, not the mapping at run
            // time.
            this.HasMany(e => e.TAB_Clientes_UsuarioUltimaAlteracao)
                .WithOptional(e => e.TAB_Usuarios_UsuarioUltimaAlteracao)
                .HasForeignKey(e => e.CodUsuariosUltimaAlteracao)
                .WillCascadeOnDelete(false);

            // WithRequired makes the user end mandatory, so CodUsuarios must be non-nullable and
            // each row needs an existing user. If the property's nullability and the required or
            // optional choice disagree, EF fails model validation when the model is built.
            // Switching one means switching the other.
            this.HasMany(e => e.TAB_ClientesLimiteCreditoHistorico)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // The creator link uses CodUsuariosCriador instead of CodUsuarios. Whatever key
            // HasForeignKey names must exist on the dependent with the same type as Cod, made
            // nullable here because the link is optional.
            this.HasMany(e => e.TAB_ClientesOcorrencias)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuariosCriador)
                .WillCascadeOnDelete(false);

            // Required: a TAB_ComprasItensFaltantes row cannot be saved without a user. With
            // cascade off, the foreign key stops a user who still has such rows from being
            // deleted.
            this.HasMany(e => e.TAB_ComprasItensFaltantes)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // TAB_Configuracao rows may carry null in CodUsuarios, so configuration rows not tied
            // to any user are allowed.
            this.HasMany(e => e.TAB_Configuracao)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ContratosManutencoes)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // Same pattern, keyed by CodUsuariosCriacao, with TAB_Usuarios_UsuariosCriacao as the
            // navigation on TAB_ContratosGraosCPRBaixas.
            this.HasMany(e => e.TAB_ContratosGraosCPRBaixas_UsuariosCriacao)
                .WithOptional(e => e.TAB_Usuarios_UsuariosCriacao)
                .HasForeignKey(e => e.CodUsuariosCriacao)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_EtiquetasImpressao)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_Erros)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FinanceiroBancosCaixaArquivos)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // Required. Rows in TAB_FinanceiroBancosCaixaCego must name an existing user, so
            // saving one without CodUsuarios set to a real Cod fails at the database.
            this.HasMany(e => e.TAB_FinanceiroBancosCaixaCego)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // Required through CodUsuariosCriacao, like TAB_FinanceiroTitulosCobranca and
            // TAB_GeradorRelatoriosVersoes below. Code inserting these rows sets that property,
            // not CodUsuarios.
            this.HasMany(e => e.TAB_FinanceiroBancosCaixaFechamento)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuariosCriacao)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FinanceiroTitulosCobranca)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuariosCriacao)
                .WillCascadeOnDelete(false);

            // Required through CodUsuarios; rows in TAB_FinanceiroRecibosPagamentosCartao cannot
            // exist without a user.
            this.HasMany(e => e.TAB_FinanceiroRecibosPagamentosCartao)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_GeradorRelatorios)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // Optional, unlike the required TAB_GeradorRelatorios link above. Filter parameters
            // may hold null in CodUsuarios, while a TAB_GeradorRelatorios row may not.
            this.HasMany(e => e.TAB_GeradorRelatoriosFiltrosParametros)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_GeradorRelatoriosVersoes)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuariosCriacao)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_GerencialClientes)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_GruposAprovacoesFixasValores)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // The approvers link is keyed by CodUsuariosAprovadores and required, so every
            // approver row names an existing user.
            this.HasMany(e => e.TAB_GruposAprovacoesFixasValoresAprovadores)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuariosAprovadores)
                .WillCascadeOnDelete(false);

            // TAB_IndicadoresNew and TAB_IndicadoresNewDashboards both require a user through
            // CodUsuariosCriador. The dashboard filter, dashboard user and indicator user links
            // that follow require one through CodUsuarios.
            this.HasMany(e => e.TAB_IndicadoresNew)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuariosCriador)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_IndicadoresNewDashboards)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuariosCriador)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_IndicadoresNewDashboardsFiltros)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_IndicadoresNewDashboardsUsuarios)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_IndicadoresNewUsuarios)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // Optional, the only indicator-related link here that allows a null CodUsuarios.
            this.HasMany(e => e.TAB_IndicadoresNewParametrosConsultaSQL)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_Kardex)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // TAB_Mensagens is linked twice: here, optionally, through CodUsuariosDestinatario
            // with navigation TAB_Usuarios_Destinatario, and further down, as required, through
            // CodUsuariosRemetente. Convention cannot tell two links between the same pair of
            // types apart, so each must name its own collection, navigation and key. Reusing one
            // navigation for both would make EF reject the model.
            this.HasMany(e => e.TAB_Mensagens)
                .WithOptional(e => e.TAB_Usuarios_Destinatario)
                .HasForeignKey(e => e.CodUsuariosDestinatario)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_MensagensProvedores)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProvedoresContatos)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // Second link to messages, with its own collection TAB_Mensagens_Remetente. Because it
            // is required, every message must name an existing user in CodUsuariosRemetente, while
            // CodUsuariosDestinatario may be null.
            this.HasMany(e => e.TAB_Mensagens_Remetente)
                .WithRequired(e => e.TAB_Usuarios_Remetente)
                .HasForeignKey(e => e.CodUsuariosRemetente)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_MDFeSeguroCarga)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // Required: each TAB_MobileSincronizacaoLog row names an existing user.
            this.HasMany(e => e.TAB_MobileSincronizacaoLog)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_NotasManifestacaoDestinatario)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // TAB_Notas also has two optional links: this one through CodUsuariosCriacao with
            // navigation TAB_Usuarios, and the next through CodUsuariosCancelamento. Either key
            // may be null independently of the other.
            this.HasMany(e => e.TAB_Notas)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuariosCriacao)
                .WillCascadeOnDelete(false);

            // Distinct collection and navigation names (TAB_Notas_UsuariosCancelamento,
            // TAB_Usuarios_Cancelamento) keep this link separate from the previous one on the same
            // entity.
            this.HasMany(e => e.TAB_Notas_UsuariosCancelamento)
                .WithOptional(e => e.TAB_Usuarios_Cancelamento)
                .HasForeignKey(e => e.CodUsuariosCancelamento)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_NotasArquivos)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_NotasAssinaturas)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_NotasItensRateioFreteCTe)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_NotasReferenciadas)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_OrdensServicosNewInteracoes)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // Required, whereas TAB_OrdensServicosNewInteracoes above is optional. Code creating
            // rows here must set CodUsuarios, while it may leave it null for interactions.
            this.HasMany(e => e.TAB_OrdensServicosNewProdutosEntregas)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_PedidosFormasPagamento)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_PedidosHistoricoNegociacao)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_PedidosItens)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProducaoLote)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProducoesComponentes)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosAgrotoxicos)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // Optional. Product barcode rows may exist without a user in CodUsuarios.
            this.HasMany(e => e.TAB_ProdutosCodigoBarra)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosFormacaoPrecos)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosFormulacoes)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosFormulacoesComponentes)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // Required, unlike most product links around it. Each TAB_ProdutosFornecedores row
            // needs an existing user.
            this.HasMany(e => e.TAB_ProdutosFornecedores)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosPrecos)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProdutosPrecosMovimentacoes)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // Required, while TAB_ProdutosPrecosMovimentacoes just above is optional, so the two
            // movement tables differ in whether CodUsuarios may be null.
            this.HasMany(e => e.TAB_ProdutosValorComercialMovimentacao)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_RomaneiosImagens)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // Most TAB_RotinasAutomaticas links from here on are optional and keyed by
            // CodUsuariosMensagemFalha. TAB_RotinasAutomaticasGiverNaturezasOperacoes is the
            // exception and uses CodUsuarios.
            this.HasMany(e => e.TAB_RotinasAutomaticasAlertaFinanceiro)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuariosMensagemFalha)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_RotinasAutomaticasBotrix)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuariosMensagemFalha)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_RotinasAutomaticasCancelamentoDocumentos)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuariosMensagemFalha)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_RotinasAutomaticasConciliadoraCartoes)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuariosMensagemFalha)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_RotinasAutomaticasEnvioMensagens)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuariosMensagemFalha)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_RotinasAutomaticasEnvioXmlAcode)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuariosMensagemFalha)
                .WillCascadeOnDelete(false);

            // The exception in this group: keyed by CodUsuarios, not CodUsuariosMensagemFalha.
            this.HasMany(e => e.TAB_RotinasAutomaticasGiverNaturezasOperacoes)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_RotinasAutomaticasIntegracaoRemessasRetornos)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuariosMensagemFalha)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_RotinasAutomaticasRotinasSQL)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuariosMensagemFalha)
                .WillCascadeOnDelete(false);

            // TAB_SenhaLiberacao links twice. This link, through CodUsuariosCriacao with
            // navigation TAB_Usuarios_Criacao, is required. The one below, through
            // CodUsuariosUtilizacao, is optional, so a row can be saved before any user is stored
            // there.
            this.HasMany(e => e.TAB_SenhaLiberacao_Criacao)
                .WithRequired(e => e.TAB_Usuarios_Criacao)
                .HasForeignKey(e => e.CodUsuariosCriacao)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_SenhaLiberacao_Utilizacao)
                .WithOptional(e => e.TAB_Usuarios_Utilizacao)
                .HasForeignKey(e => e.CodUsuariosUtilizacao)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_SIGEPContratosCartaoPostagem)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_SementesTermosConformidade)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuariosCriacao)
                .WillCascadeOnDelete(false);

            // TAB_TokenAPI rows may hold null in CodUsuarios. With cascade off, the database never
            // removes tokens along with a user.
            this.HasMany(e => e.TAB_TokenAPI)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosAcessos)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosAcessosMobile)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosBancos)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosBibliotecaConteudoStatusCRM)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosCondicoes)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // TAB_UsuariosEmpresas and most of the TAB_Usuarios* links that follow are required.
            // Before a user can be deleted, the user's rows in those tables must be deleted or
            // moved, or the delete violates the foreign key.
            this.HasMany(e => e.TAB_UsuariosEmpresas)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosFuncionarios)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosGraosBalanca)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosGruposCRM)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosGruposUsuarios)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosHorasBloqueio)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosMenu)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosNaturezaOperacao)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosOrdensServicosNewStatus)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosPedidosStatus)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosPedidosStatusLogistica)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // TAB_UsuariosPermissoes is optional while the three CRM permission links after it are
            // required. CodUsuarios must be nullable in the first and non-nullable in the others.
            this.HasMany(e => e.TAB_UsuariosPermissoes)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosPermissoesCRM)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosPermissoesCRMAtividadesTiposCampos)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosPreVendaStatus)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // Optional: rows in TAB_UsuariosProdutosPrecosTipos may carry null in CodUsuarios.
            this.HasMany(e => e.TAB_UsuariosProdutosPrecosTipos)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosRastreamento)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosSetores)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // TAB_TabelasFonteDados and its permissions table both require a user through
            // CodUsuarios.
            this.HasMany(e => e.TAB_TabelasFonteDados)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_TabelasFonteDadosPermissoes)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // The four agro_ and agrotoxico_ collections are all optional links keyed by
            // CodUsuarios. The prefix is part of the property name and must match the collection
            // declared on TAB_Usuarios.
            this.HasMany(e => e.agro_TAB_AtividadesInsumos)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.agro_TAB_EmpreendimentosTalhoes)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.agro_TAB_PropriedadesEmpresas)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.agrotoxico_TAB_ReceitaDiagnosticos)
                .WithOptional(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // Required: each crm_TAB_AtividadesMatriz row names an existing user.
            this.HasMany(e => e.crm_TAB_AtividadesMatriz)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // crm_TAB_UsuariosCRM points at TAB_Usuarios twice, through CodUsuarios and
            // CodUsuariosCRM, and both links are required. Cascade must stay off on at least one
            // of them, because SQL Server rejects two cascading foreign keys from one table to the
            // same parent as multiple cascade paths.
            this.HasMany(e => e.crm_TAB_UsuariosCRM)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // The second link uses collection crm_TAB_UsuariosCRM_CRM and navigation
            // TAB_Usuarios_CRM. Swapping the two keys between these blocks would still build but
            // reverse which user each collection returns.
            this.HasMany(e => e.crm_TAB_UsuariosCRM_CRM)
                .WithRequired(e => e.TAB_Usuarios_CRM)
                .HasForeignKey(e => e.CodUsuariosCRM)
                .WillCascadeOnDelete(false);

            // Required, like the last link below. A new link added here needs the collection on
            // TAB_Usuarios, the navigation and key on the dependent, and the column in its table,
            // or model validation or the first query fails.
            this.HasMany(e => e.TAB_AssinaturasEletronicasDocumentos)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);

            // Required through CodUsuarios, and with cascade off like every link above.
            this.HasMany(e => e.TAB_ComexProcessosFinanceiroDespesas)
                .WithRequired(e => e.TAB_Usuarios)
                .HasForeignKey(e => e.CodUsuarios)
                .WillCascadeOnDelete(false);
        }
    }
}
