/*
 * Entity Framework 6 entity for a system user. It holds the password fields, optional company,
 * employee and web communication manager keys, the required CRM account and contact keys, and the
 * active flag. It is also the inverse side of many relations that other tables hold to a user. Its
 * Api and Mensagem parts add the login, mobile access, Azure DevOps and e-mail members. Nothing in
 * this part validates or saves a user; it only carries data for the context.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Usuarios
	{
		/// <summary>
		/// Creates one empty HashSet for each collection navigation declared below, in the same
		/// order. Code that builds a new user can therefore call Add on any of them at once, and
		/// enumerating a fresh user's relations yields nothing instead of throwing a
		/// NullReferenceException. The setters can still replace any set later, including with
		/// null.
		/// </summary>
		public TAB_Usuarios()
		{
			this.TAB_Acessos = new HashSet<TAB_Acessos>();
			this.TAB_AssinaturasEletronicasDocumentos = new HashSet<TAB_AssinaturasEletronicasDocumentos>();
			this.TAB_ChequesArquivos = new HashSet<TAB_ChequesArquivos>();
			this.TAB_ClientesCpfCnpjAutorizadosDowloadDFe = new HashSet<TAB_ClientesCpfCnpjAutorizadosDowloadDFe>();
			this.TAB_ClientesLimiteCreditoHistorico = new HashSet<TAB_ClientesLimiteCreditoHistorico>();
			this.TAB_ClientesOcorrencias = new HashSet<TAB_ClientesOcorrencias>();
			// Clients whose last-change user is this one. The suffix keeps this set apart from
			// TAB_Clientes_ContaCRM, which points from the user to a single client.
			this.TAB_Clientes_UsuarioUltimaAlteracao = new HashSet<TAB_Clientes>();
			this.TAB_ComexProcessosFinanceiroDespesas = new HashSet<TAB_ComexProcessosFinanceiroDespesas>();
			this.TAB_ComprasItensFaltantes = new HashSet<TAB_ComprasItensFaltantes>();
			this.TAB_Configuracao = new HashSet<TAB_Configuracao>();
			// The _UsuariosCriacao suffix names the creating-user relation of these rows.
			this.TAB_ContratosGraosCPRBaixas_UsuariosCriacao = new HashSet<TAB_ContratosGraosCPRBaixas>();
			this.TAB_ContratosManutencoes = new HashSet<TAB_ContratosManutencoes>();
			this.TAB_Erros = new HashSet<TAB_Erros>();
			this.TAB_EtiquetasImpressao = new HashSet<TAB_EtiquetasImpressao>();
			this.TAB_FinanceiroBancosCaixaArquivos = new HashSet<TAB_FinanceiroBancosCaixaArquivos>();
			this.TAB_FinanceiroBancosCaixaCego = new HashSet<TAB_FinanceiroBancosCaixaCego>();
			this.TAB_FinanceiroBancosCaixaFechamento = new HashSet<TAB_FinanceiroBancosCaixaFechamento>();
			this.TAB_FinanceiroRecibosPagamentosCartao = new HashSet<TAB_FinanceiroRecibosPagamentosCartao>();
			this.TAB_FinanceiroTitulosCobranca = new HashSet<TAB_FinanceiroTitulosCobranca>();
			this.TAB_GeradorRelatorios = new HashSet<TAB_GeradorRelatorios>();
			this.TAB_GeradorRelatoriosFiltrosParametros = new HashSet<TAB_GeradorRelatoriosFiltrosParametros>();
			this.TAB_GeradorRelatoriosVersoes = new HashSet<TAB_GeradorRelatoriosVersoes>();
			this.TAB_GerencialClientes = new HashSet<TAB_GerencialClientes>();
			// The property is spelled TAB_GruposAprovacoesFixasValores while its element type is
			// TAB_GruposAprovacoesFaixasValores. Code must use the property name exactly as
			// written, and the same applies to the approvers set on the next line.
			this.TAB_GruposAprovacoesFixasValores = new HashSet<TAB_GruposAprovacoesFaixasValores>();
			this.TAB_GruposAprovacoesFixasValoresAprovadores = new HashSet<TAB_GruposAprovacoesFaixasValoresAprovadores>();
			this.TAB_IndicadoresNew = new HashSet<TAB_IndicadoresNew>();
			this.TAB_IndicadoresNewDashboards = new HashSet<TAB_IndicadoresNewDashboards>();
			this.TAB_IndicadoresNewDashboardsFiltros = new HashSet<TAB_IndicadoresNewDashboardsFiltros>();
			this.TAB_IndicadoresNewDashboardsUsuarios = new HashSet<TAB_IndicadoresNewDashboardsUsuarios>();
			this.TAB_IndicadoresNewParametrosConsultaSQL = new HashSet<TAB_IndicadoresNewParametrosConsultaSQL>();
			this.TAB_IndicadoresNewUsuarios = new HashSet<TAB_IndicadoresNewUsuarios>();
			this.TAB_Kardex = new HashSet<TAB_Kardex>();
			this.TAB_MDFeSeguroCarga = new HashSet<TAB_MDFeSeguroCarga>();
			this.TAB_Mensagens = new HashSet<TAB_Mensagens>();
			this.TAB_MensagensProvedores = new HashSet<TAB_MensagensProvedores>();
			// This is a separate HashSet from TAB_Mensagens, so adding a message to one does not
			// place it in the other, even though both hold the same entity type.
			this.TAB_Mensagens_Remetente = new HashSet<TAB_Mensagens>();
			this.TAB_MobileSincronizacaoLog = new HashSet<TAB_MobileSincronizacaoLog>();
			this.TAB_Notas = new HashSet<TAB_Notas>();
			this.TAB_NotasArquivos = new HashSet<TAB_NotasArquivos>();
			this.TAB_NotasAssinaturas = new HashSet<TAB_NotasAssinaturas>();
			this.TAB_NotasItensRateioFreteCTe = new HashSet<TAB_NotasItensRateioFreteCTe>();
			this.TAB_NotasManifestacaoDestinatario = new HashSet<TAB_NotasManifestacaoDestinatario>();
			this.TAB_NotasReferenciadas = new HashSet<TAB_NotasReferenciadas>();
			// This set is also separate from TAB_Notas, for the same reason as the two message
			// sets above.
			this.TAB_Notas_UsuariosCancelamento = new HashSet<TAB_Notas>();
			this.TAB_OrdensServicosNewInteracoes = new HashSet<TAB_OrdensServicosNewInteracoes>();
			this.TAB_OrdensServicosNewProdutosEntregas = new HashSet<TAB_OrdensServicosNewProdutosEntregas>();
			this.TAB_PedidosFormasPagamento = new HashSet<TAB_PedidosFormasPagamento>();
			this.TAB_PedidosHistoricoNegociacao = new HashSet<TAB_PedidosHistoricoNegociacao>();
			this.TAB_PedidosItens = new HashSet<TAB_PedidosItens>();
			this.TAB_ProducaoLote = new HashSet<TAB_ProducaoLote>();
			this.TAB_ProducoesComponentes = new HashSet<TAB_ProducoesComponentes>();
			this.TAB_ProdutosAgrotoxicos = new HashSet<TAB_ProdutosAgrotoxicos>();
			this.TAB_ProdutosCodigoBarra = new HashSet<TAB_ProdutosCodigoBarra>();
			this.TAB_ProdutosFormacaoPrecos = new HashSet<TAB_ProdutosFormacaoPrecos>();
			this.TAB_ProdutosFormulacoes = new HashSet<TAB_ProdutosFormulacoes>();
			this.TAB_ProdutosFormulacoesComponentes = new HashSet<TAB_ProdutosFormulacoesComponentes>();
			this.TAB_ProdutosFornecedores = new HashSet<TAB_ProdutosFornecedores>();
			this.TAB_ProdutosPrecos = new HashSet<TAB_ProdutosPrecos>();
			this.TAB_ProdutosPrecosMovimentacoes = new HashSet<TAB_ProdutosPrecosMovimentacoes>();
			this.TAB_ProdutosValorComercialMovimentacao = new HashSet<TAB_ProdutosValorComercialMovimentacao>();
			this.TAB_ProvedoresContatos = new HashSet<TAB_ProvedoresContatos>();
			this.TAB_RomaneiosImagens = new HashSet<TAB_RomaneiosImagens>();
			this.TAB_RotinasAutomaticasAlertaFinanceiro = new HashSet<TAB_RotinasAutomaticasAlertaFinanceiro>();
			this.TAB_RotinasAutomaticasBotrix = new HashSet<TAB_RotinasAutomaticasBotrix>();
			this.TAB_RotinasAutomaticasCancelamentoDocumentos = new HashSet<TAB_RotinasAutomaticasCancelamentoDocumentos>();
			this.TAB_RotinasAutomaticasConciliadoraCartoes = new HashSet<TAB_RotinasAutomaticasConciliadoraCartoes>();
			this.TAB_RotinasAutomaticasEnvioMensagens = new HashSet<TAB_RotinasAutomaticasEnvioMensagens>();
			this.TAB_RotinasAutomaticasEnvioXmlAcode = new HashSet<TAB_RotinasAutomaticasEnvioXmlAcode>();
			this.TAB_RotinasAutomaticasGiverNaturezasOperacoes = new HashSet<TAB_RotinasAutomaticasGiverNaturezasOperacoes>();
			this.TAB_RotinasAutomaticasIntegracaoRemessasRetornos = new HashSet<TAB_RotinasAutomaticasIntegracaoRemessasRetornos>();
			this.TAB_RotinasAutomaticasRotinasSQL = new HashSet<TAB_RotinasAutomaticasRotinasSQL>();
			this.TAB_SIGEPContratosCartaoPostagem = new HashSet<TAB_SIGEPContratosCartaoPostagem>();
			// Its elements are conformity terms, whose only user key is CodUsuariosCriacao, so
			// this set holds the terms a user created.
			this.TAB_SementesTermosConformidade = new HashSet<TAB_SementesTermosConformidade>();
			// Two sets of the same type, matching the two user keys of TAB_SenhasLiberacao.
			this.TAB_SenhaLiberacao_Criacao = new HashSet<TAB_SenhasLiberacao>();
			this.TAB_SenhaLiberacao_Utilizacao = new HashSet<TAB_SenhasLiberacao>();
			this.TAB_TabelasFonteDados = new HashSet<TAB_TabelasFonteDados>();
			this.TAB_TabelasFonteDadosPermissoes = new HashSet<TAB_TabelasFonteDadosPermissoes>();
			// A token whose CodUsuarios is null belongs to no user's set.
			this.TAB_TokenAPI = new HashSet<TAB_TokenAPI>();
			this.TAB_UsuariosAcessos = new HashSet<TAB_UsuariosAcessos>();
			this.TAB_UsuariosAcessosMobile = new HashSet<TAB_UsuariosAcessosMobile>();
			this.TAB_UsuariosBancos = new HashSet<TAB_UsuariosBancos>();
			this.TAB_UsuariosBibliotecaConteudoStatusCRM = new HashSet<TAB_UsuariosBibliotecaConteudoStatusCRM>();
			this.TAB_UsuariosCondicoes = new HashSet<TAB_UsuariosCondicoes>();
			this.TAB_UsuariosEmpresas = new HashSet<TAB_UsuariosEmpresas>();
			this.TAB_UsuariosFuncionarios = new HashSet<TAB_UsuariosFuncionarios>();
			this.TAB_UsuariosGraosBalanca = new HashSet<TAB_UsuariosGraosBalanca>();
			this.TAB_UsuariosGruposCRM = new HashSet<TAB_UsuariosGruposCRM>();
			this.TAB_UsuariosGruposUsuarios = new HashSet<TAB_UsuariosGruposUsuarios>();
			this.TAB_UsuariosHorasBloqueio = new HashSet<TAB_UsuariosHorasBloqueio>();
			this.TAB_UsuariosMenu = new HashSet<TAB_UsuariosMenu>();
			this.TAB_UsuariosNaturezaOperacao = new HashSet<TAB_UsuariosNaturezaOperacao>();
			this.TAB_UsuariosOrdensServicosNewStatus = new HashSet<TAB_UsuariosOrdensServicosNewStatus>();
			this.TAB_UsuariosPedidosStatus = new HashSet<TAB_UsuariosPedidosStatus>();
			this.TAB_UsuariosPedidosStatusLogistica = new HashSet<TAB_UsuariosPedidosStatusLogistica>();
			this.TAB_UsuariosPermissoes = new HashSet<TAB_UsuariosPermissoes>();
			this.TAB_UsuariosPermissoesCRM = new HashSet<TAB_UsuariosPermissoesCRM>();
			this.TAB_UsuariosPermissoesCRMAtividadesTiposCampos = new HashSet<TAB_UsuariosPermissoesCRMAtividadesTiposCampos>();
			this.TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos = new HashSet<TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos>();
			this.TAB_UsuariosPreVendaStatus = new HashSet<TAB_UsuariosPreVendaStatus>();
			this.TAB_UsuariosProdutosPrecosTipos = new HashSet<TAB_UsuariosProdutosPrecosTipos>();
			this.TAB_UsuariosRastreamento = new HashSet<TAB_UsuariosRastreamento>();
			this.TAB_UsuariosSetores = new HashSet<TAB_UsuariosSetores>();
			// These last sets reach entity types in ModelAgro, ModelAgrotoxico and ModelCRM, so
			// they are written with full namespaces.
			this.agro_TAB_AtividadesInsumos = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelAgro.agro_TAB_AtividadesInsumos>();
			this.agro_TAB_EmpreendimentosTalhoes = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelAgro.agro_TAB_EmpreendimentosTalhoes>();
			this.agro_TAB_PropriedadesEmpresas = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelAgro.agro_TAB_PropriedadesEmpresas>();
			this.agrotoxico_TAB_ReceitaDiagnosticos = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_ReceitaDiagnosticos>();
			this.crm_TAB_AtividadesMatriz = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_AtividadesMatriz>();
			this.crm_TAB_UsuariosCRM = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_UsuariosCRM>();
			// This is a second, independent set of crm_TAB_UsuariosCRM, next to the one on the
			// line above.
			this.crm_TAB_UsuariosCRM_CRM = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_UsuariosCRM>();
		}

		/// <summary>
		/// The key that user columns elsewhere refer to, such as TAB_TokenAPI.CodUsuarios and
		/// TAB_TabelasFonteDados.CodUsuarios.
		/// </summary>
		public int Cod { get; set; }
		public string Senha { get; set; }
		/// <summary>
		/// Plain text like Senha; this class does not transform either value.
		/// </summary>
		public string SenhaLiberacao { get; set; }
		/// <summary>
		/// Nullable, so a reader gets null when no limit is stored and must choose its own
		/// handling. This class enforces no range such as 0 to 100.
		/// </summary>
		public decimal? PercentualDescontoMaximoSenhaLiberacao { get; set; }
		/// <summary>
		/// Null leaves the user without a company, and the TAB_Empresas navigation then stays null
		/// as well.
		/// </summary>
		public int? CodEmpresas { get; set; }
		public int? CodFuncionarios { get; set; }
		/// <summary>
		/// Not nullable, so a new instance holds 0 until a caller assigns a client key for
		/// TAB_Clientes_ContaCRM to point at.
		/// </summary>
		public int CodContaCRM { get; set; }
		/// <summary>
		/// Optional key behind the TAB_GerenciadoresComunicacaoWeb navigation. When it is null,
		/// that navigation is null too.
		/// </summary>
		public int? CodGerenciadoresComunicacaoWeb { get; set; }
		public string Descricao { get; set; }
		/// <summary>
		/// A bool defaults to false, so a user built in code is inactive until Ativo is set.
		/// </summary>
		public bool Ativo { get; set; }
		/// <summary>
		/// Not nullable, so it is 0 on a new instance until it is set.
		/// </summary>
		public int CodContatos { get; set; }

		/// <summary>
		/// The single client navigation for CodContaCRM. The ContaCRM suffix separates it from the
		/// TAB_Clientes_UsuarioUltimaAlteracao set.
		/// </summary>
		public virtual TAB_Clientes TAB_Clientes_ContaCRM { get; set; }
		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_GerenciadoresComunicacaoWeb TAB_GerenciadoresComunicacaoWeb { get; set; }
		/// <summary>
		/// All collection navigations from here on are virtual. When lazy loading is on, this lets
		/// Entity Framework 6 proxies load each set the first time it is read, which can mean one
		/// query per set touched on a user.
		/// </summary>
		public virtual ICollection<TAB_Acessos> TAB_Acessos { get; set; }
		public virtual ICollection<TAB_AssinaturasEletronicasDocumentos> TAB_AssinaturasEletronicasDocumentos { get; set; }
		public virtual ICollection<TAB_ChequesArquivos> TAB_ChequesArquivos { get; set; }
		public virtual ICollection<TAB_ClientesCpfCnpjAutorizadosDowloadDFe> TAB_ClientesCpfCnpjAutorizadosDowloadDFe { get; set; }
		public virtual ICollection<TAB_ClientesLimiteCreditoHistorico> TAB_ClientesLimiteCreditoHistorico { get; set; }
		public virtual ICollection<TAB_ClientesOcorrencias> TAB_ClientesOcorrencias { get; set; }
		/// <summary>
		/// Paired with TAB_Clientes_ContaCRM: this set runs from the clients to the user, while the
		/// single navigation runs from the user to one client.
		/// </summary>
		public virtual ICollection<TAB_Clientes> TAB_Clientes_UsuarioUltimaAlteracao { get; set; }
		public virtual ICollection<TAB_ComexProcessosFinanceiroDespesas> TAB_ComexProcessosFinanceiroDespesas { get; set; }
		public virtual ICollection<TAB_ComprasItensFaltantes> TAB_ComprasItensFaltantes { get; set; }
		public virtual ICollection<TAB_Configuracao> TAB_Configuracao { get; set; }
		public virtual ICollection<TAB_ContratosGraosCPRBaixas> TAB_ContratosGraosCPRBaixas_UsuariosCriacao { get; set; }
		public virtual ICollection<TAB_ContratosManutencoes> TAB_ContratosManutencoes { get; set; }
		public virtual ICollection<TAB_Erros> TAB_Erros { get; set; }
		public virtual ICollection<TAB_EtiquetasImpressao> TAB_EtiquetasImpressao { get; set; }
		public virtual ICollection<TAB_FinanceiroBancosCaixaArquivos> TAB_FinanceiroBancosCaixaArquivos { get; set; }
		public virtual ICollection<TAB_FinanceiroBancosCaixaCego> TAB_FinanceiroBancosCaixaCego { get; set; }
		public virtual ICollection<TAB_FinanceiroBancosCaixaFechamento> TAB_FinanceiroBancosCaixaFechamento { get; set; }
		public virtual ICollection<TAB_FinanceiroRecibosPagamentosCartao> TAB_FinanceiroRecibosPagamentosCartao { get; set; }
		public virtual ICollection<TAB_FinanceiroTitulosCobranca> TAB_FinanceiroTitulosCobranca { get; set; }
		public virtual ICollection<TAB_GeradorRelatorios> TAB_GeradorRelatorios { get; set; }
		public virtual ICollection<TAB_GeradorRelatoriosFiltrosParametros> TAB_GeradorRelatoriosFiltrosParametros { get; set; }
		public virtual ICollection<TAB_GeradorRelatoriosVersoes> TAB_GeradorRelatoriosVersoes { get; set; }
		public virtual ICollection<TAB_GerencialClientes> TAB_GerencialClientes { get; set; }
		/// <summary>
		/// Spelled Fixas, unlike its element type's Faixas. Renaming the property would break every
		/// query and include path that uses the current name.
		/// </summary>
		public virtual ICollection<TAB_GruposAprovacoesFaixasValores> TAB_GruposAprovacoesFixasValores { get; set; }
		public virtual ICollection<TAB_GruposAprovacoesFaixasValoresAprovadores> TAB_GruposAprovacoesFixasValoresAprovadores { get; set; }
		public virtual ICollection<TAB_IndicadoresNew> TAB_IndicadoresNew { get; set; }
		public virtual ICollection<TAB_IndicadoresNewDashboards> TAB_IndicadoresNewDashboards { get; set; }
		public virtual ICollection<TAB_IndicadoresNewDashboardsFiltros> TAB_IndicadoresNewDashboardsFiltros { get; set; }
		public virtual ICollection<TAB_IndicadoresNewDashboardsUsuarios> TAB_IndicadoresNewDashboardsUsuarios { get; set; }
		public virtual ICollection<TAB_IndicadoresNewParametrosConsultaSQL> TAB_IndicadoresNewParametrosConsultaSQL { get; set; }
		public virtual ICollection<TAB_IndicadoresNewUsuarios> TAB_IndicadoresNewUsuarios { get; set; }
		public virtual ICollection<TAB_Kardex> TAB_Kardex { get; set; }
		public virtual ICollection<TAB_MDFeSeguroCarga> TAB_MDFeSeguroCarga { get; set; }
		/// <summary>
		/// Messages of one user relation. The sender relation is kept in TAB_Mensagens_Remetente,
		/// and a query must pick the set that matches the key it needs.
		/// </summary>
		public virtual ICollection<TAB_Mensagens> TAB_Mensagens { get; set; }
		public virtual ICollection<TAB_MensagensProvedores> TAB_MensagensProvedores { get; set; }
		/// <summary>
		/// Messages in which this user is the sender, held apart from TAB_Mensagens.
		/// </summary>
		public virtual ICollection<TAB_Mensagens> TAB_Mensagens_Remetente { get; set; }
		public virtual ICollection<TAB_MobileSincronizacaoLog> TAB_MobileSincronizacaoLog { get; set; }
		/// <summary>
		/// Notes of one user relation. The cancelling user's notes are kept in
		/// TAB_Notas_UsuariosCancelamento.
		/// </summary>
		public virtual ICollection<TAB_Notas> TAB_Notas { get; set; }
		public virtual ICollection<TAB_NotasArquivos> TAB_NotasArquivos { get; set; }
		public virtual ICollection<TAB_NotasAssinaturas> TAB_NotasAssinaturas { get; set; }
		public virtual ICollection<TAB_NotasItensRateioFreteCTe> TAB_NotasItensRateioFreteCTe { get; set; }
		public virtual ICollection<TAB_NotasManifestacaoDestinatario> TAB_NotasManifestacaoDestinatario { get; set; }
		public virtual ICollection<TAB_NotasReferenciadas> TAB_NotasReferenciadas { get; set; }
		/// <summary>
		/// Notes this user cancelled, held apart from TAB_Notas even though both sets have the same
		/// element type.
		/// </summary>
		public virtual ICollection<TAB_Notas> TAB_Notas_UsuariosCancelamento { get; set; }
		public virtual ICollection<TAB_OrdensServicosNewInteracoes> TAB_OrdensServicosNewInteracoes { get; set; }
		public virtual ICollection<TAB_OrdensServicosNewProdutosEntregas> TAB_OrdensServicosNewProdutosEntregas { get; set; }
		public virtual ICollection<TAB_PedidosFormasPagamento> TAB_PedidosFormasPagamento { get; set; }
		public virtual ICollection<TAB_PedidosHistoricoNegociacao> TAB_PedidosHistoricoNegociacao { get; set; }
		public virtual ICollection<TAB_PedidosItens> TAB_PedidosItens { get; set; }
		public virtual ICollection<TAB_ProducaoLote> TAB_ProducaoLote { get; set; }
		public virtual ICollection<TAB_ProducoesComponentes> TAB_ProducoesComponentes { get; set; }
		public virtual ICollection<TAB_ProdutosAgrotoxicos> TAB_ProdutosAgrotoxicos { get; set; }
		public virtual ICollection<TAB_ProdutosCodigoBarra> TAB_ProdutosCodigoBarra { get; set; }
		public virtual ICollection<TAB_ProdutosFormacaoPrecos> TAB_ProdutosFormacaoPrecos { get; set; }
		public virtual ICollection<TAB_ProdutosFormulacoes> TAB_ProdutosFormulacoes { get; set; }
		public virtual ICollection<TAB_ProdutosFormulacoesComponentes> TAB_ProdutosFormulacoesComponentes { get; set; }
		public virtual ICollection<TAB_ProdutosFornecedores> TAB_ProdutosFornecedores { get; set; }
		public virtual ICollection<TAB_ProdutosPrecos> TAB_ProdutosPrecos { get; set; }
		public virtual ICollection<TAB_ProdutosPrecosMovimentacoes> TAB_ProdutosPrecosMovimentacoes { get; set; }
		public virtual ICollection<TAB_ProdutosValorComercialMovimentacao> TAB_ProdutosValorComercialMovimentacao { get; set; }
		public virtual ICollection<TAB_ProvedoresContatos> TAB_ProvedoresContatos { get; set; }
		public virtual ICollection<TAB_RomaneiosImagens> TAB_RomaneiosImagens { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasAlertaFinanceiro> TAB_RotinasAutomaticasAlertaFinanceiro { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasBotrix> TAB_RotinasAutomaticasBotrix { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasCancelamentoDocumentos> TAB_RotinasAutomaticasCancelamentoDocumentos { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasConciliadoraCartoes> TAB_RotinasAutomaticasConciliadoraCartoes { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasEnvioMensagens> TAB_RotinasAutomaticasEnvioMensagens { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasEnvioXmlAcode> TAB_RotinasAutomaticasEnvioXmlAcode { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasGiverNaturezasOperacoes> TAB_RotinasAutomaticasGiverNaturezasOperacoes { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasIntegracaoRemessasRetornos> TAB_RotinasAutomaticasIntegracaoRemessasRetornos { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasRotinasSQL> TAB_RotinasAutomaticasRotinasSQL { get; set; }
		public virtual ICollection<TAB_SIGEPContratosCartaoPostagem> TAB_SIGEPContratosCartaoPostagem { get; set; }
		/// <summary>
		/// Inverse of TAB_SementesTermosConformidade.TAB_Usuarios, holding the terms this user
		/// created.
		/// </summary>
		public virtual ICollection<TAB_SementesTermosConformidade> TAB_SementesTermosConformidade { get; set; }
		/// <summary>
		/// Release passwords this user created, the inverse of TAB_Usuarios_Criacao over the
		/// required CodUsuariosCriacao key.
		/// </summary>
		public virtual ICollection<TAB_SenhasLiberacao> TAB_SenhaLiberacao_Criacao { get; set; }
		/// <summary>
		/// Release passwords this user used, the inverse of TAB_Usuarios_Utilizacao. Because
		/// CodUsuariosUtilizacao is nullable, a password not yet tied to a user appears in no
		/// user's set.
		/// </summary>
		public virtual ICollection<TAB_SenhasLiberacao> TAB_SenhaLiberacao_Utilizacao { get; set; }
		/// <summary>
		/// Data source tables whose own CodUsuarios is this user.
		/// </summary>
		public virtual ICollection<TAB_TabelasFonteDados> TAB_TabelasFonteDados { get; set; }
		/// <summary>
		/// Permission rows for this user. A table may appear here and in TAB_TabelasFonteDados,
		/// because those are two different relations.
		/// </summary>
		public virtual ICollection<TAB_TabelasFonteDadosPermissoes> TAB_TabelasFonteDadosPermissoes { get; set; }
		/// <summary>
		/// Tokens that have this user as their CodUsuarios. The Api part's validation keeps new and
		/// updated tokens from having no user.
		/// </summary>
		public virtual ICollection<TAB_TokenAPI> TAB_TokenAPI { get; set; }
		public virtual ICollection<TAB_UsuariosAcessos> TAB_UsuariosAcessos { get; set; }
		public virtual ICollection<TAB_UsuariosAcessosMobile> TAB_UsuariosAcessosMobile { get; set; }
		public virtual ICollection<TAB_UsuariosBancos> TAB_UsuariosBancos { get; set; }
		public virtual ICollection<TAB_UsuariosBibliotecaConteudoStatusCRM> TAB_UsuariosBibliotecaConteudoStatusCRM { get; set; }
		public virtual ICollection<TAB_UsuariosCondicoes> TAB_UsuariosCondicoes { get; set; }
		public virtual ICollection<TAB_UsuariosEmpresas> TAB_UsuariosEmpresas { get; set; }
		public virtual ICollection<TAB_UsuariosFuncionarios> TAB_UsuariosFuncionarios { get; set; }
		public virtual ICollection<TAB_UsuariosGraosBalanca> TAB_UsuariosGraosBalanca { get; set; }
		public virtual ICollection<TAB_UsuariosGruposCRM> TAB_UsuariosGruposCRM { get; set; }
		public virtual ICollection<TAB_UsuariosGruposUsuarios> TAB_UsuariosGruposUsuarios { get; set; }
		public virtual ICollection<TAB_UsuariosHorasBloqueio> TAB_UsuariosHorasBloqueio { get; set; }
		public virtual ICollection<TAB_UsuariosMenu> TAB_UsuariosMenu { get; set; }
		public virtual ICollection<TAB_UsuariosNaturezaOperacao> TAB_UsuariosNaturezaOperacao { get; set; }
		public virtual ICollection<TAB_UsuariosOrdensServicosNewStatus> TAB_UsuariosOrdensServicosNewStatus { get; set; }
		public virtual ICollection<TAB_UsuariosPedidosStatus> TAB_UsuariosPedidosStatus { get; set; }
		public virtual ICollection<TAB_UsuariosPedidosStatusLogistica> TAB_UsuariosPedidosStatusLogistica { get; set; }
		public virtual ICollection<TAB_UsuariosPermissoes> TAB_UsuariosPermissoes { get; set; }
		public virtual ICollection<TAB_UsuariosPermissoesCRM> TAB_UsuariosPermissoesCRM { get; set; }
		public virtual ICollection<TAB_UsuariosPermissoesCRMAtividadesTiposCampos> TAB_UsuariosPermissoesCRMAtividadesTiposCampos { get; set; }
		public virtual ICollection<TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos> TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos { get; set; }
		public virtual ICollection<TAB_UsuariosPreVendaStatus> TAB_UsuariosPreVendaStatus { get; set; }
		public virtual ICollection<TAB_UsuariosProdutosPrecosTipos> TAB_UsuariosProdutosPrecosTipos { get; set; }
		public virtual ICollection<TAB_UsuariosRastreamento> TAB_UsuariosRastreamento { get; set; }
		public virtual ICollection<TAB_UsuariosSetores> TAB_UsuariosSetores { get; set; }
		/// <summary>
		/// Agro sets whose element types live in ModelAgro.
		/// </summary>
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelAgro.agro_TAB_AtividadesInsumos> agro_TAB_AtividadesInsumos { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelAgro.agro_TAB_EmpreendimentosTalhoes> agro_TAB_EmpreendimentosTalhoes { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelAgro.agro_TAB_PropriedadesEmpresas> agro_TAB_PropriedadesEmpresas { get; set; }
		/// <summary>
		/// The only agrotoxico set; its element type lives in ModelAgrotoxico.
		/// </summary>
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_ReceitaDiagnosticos> agrotoxico_TAB_ReceitaDiagnosticos { get; set; }
		/// <summary>
		/// CRM sets whose element types live in ModelCRM.
		/// </summary>
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_AtividadesMatriz> crm_TAB_AtividadesMatriz { get; set; }
		/// <summary>
		/// First of two sets of crm_TAB_UsuariosCRM. Each set stands for a different user key of
		/// that table.
		/// </summary>
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_UsuariosCRM> crm_TAB_UsuariosCRM { get; set; }
		/// <summary>
		/// Second set of crm_TAB_UsuariosCRM, distinguished only by its _CRM suffix. Code must use
		/// the name that matches the key it navigates.
		/// </summary>
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_UsuariosCRM> crm_TAB_UsuariosCRM_CRM { get; set; }
	}
}
