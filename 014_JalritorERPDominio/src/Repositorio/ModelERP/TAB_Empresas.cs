/*
 * Entity Framework entity for a company. This part holds Cod, the tax rates, Ativo and Descricao,
 * plus one collection for each dependent table; the other TAB_Empresas partials add the columns
 * each module reads. The constructor gives every collection declared here an empty HashSet, so a
 * new company can take children at once. A child row carries a non-nullable CodEmpresas and a
 * TAB_Empresas reference back, as TAB_EmpresasAutorizadosDownloadDocumentosEletronicos below
 * shows. Nothing in this part computes or checks anything; all rules on these values belong to
 * their readers.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Empresas
	{
		/// <summary>
		/// Runs for every instance, whether it is built with new in code or created by EF when
		/// reading rows. No collection property here therefore starts null, and code such as
		/// empresa.TAB_Usuarios.Add(usuario) needs no null check. A setter can still assign null to
		/// a set, so the guarantee lasts only until some code does that.
		/// </summary>
		public TAB_Empresas()
		{
			// HashSet compares with the element type's equality. Adding one instance twice leaves
			// a single entry, while two distinct objects for the same database row both stay
			// unless their type overrides Equals.
			this.TAB_AssinaturasEletronicasConfiguracoes = new HashSet<TAB_AssinaturasEletronicasConfiguracoes>();
			this.TAB_AssinaturasEletronicasDocumentos = new HashSet<TAB_AssinaturasEletronicasDocumentos>();
			this.TAB_AurynConfiguracoes = new HashSet<TAB_AurynConfiguracoes>();
			this.TAB_AurynConfiguracoes_Fotos = new HashSet<TAB_AurynConfiguracoes>();
			this.TAB_Bancos = new HashSet<TAB_Bancos>();
			this.TAB_BancosCertificados = new HashSet<TAB_BancosCertificados>();
			this.TAB_BancosEmpresas = new HashSet<TAB_BancosEmpresas>();
			this.TAB_CentrosCustoEmpresa = new HashSet<TAB_CentrosCustoEmpresas>();
			this.TAB_ClientesOcorrencias = new HashSet<TAB_ClientesOcorrencias>();
			this.TAB_ComexProcessos = new HashSet<TAB_ComexProcessos>();
			this.TAB_ComprasItensFaltantes = new HashSet<TAB_ComprasItensFaltantes>();
			this.TAB_CondicoesEmpresas = new HashSet<TAB_CondicoesEmpresas>();
			this.TAB_Configuracao = new HashSet<TAB_Configuracao>();
			this.TAB_ConfiguradorEnvioMensagem = new HashSet<TAB_ConfiguradorEnvioMensagem>();
			this.TAB_ConfiguradorFrete = new HashSet<TAB_ConfiguradorFrete>();
			this.TAB_ConfiguradorGraosSafrasBloqueio = new HashSet<TAB_ConfiguradorGraosSafrasBloqueio>();
			this.TAB_ConfiguradorNumeracoes = new HashSet<TAB_ConfiguradorNumeracoes>();
			this.TAB_ConhecimentosTransporteDestinados = new HashSet<TAB_ConhecimentosTransporteDestinados>();
			this.TAB_Contabilidade = new HashSet<TAB_Contabilidade>();
			this.TAB_Contratos = new HashSet<TAB_Contratos>();
			this.TAB_Cotacoes = new HashSet<TAB_Cotacoes>();
			this.TAB_ECommerce = new HashSet<TAB_ECommerce>();
			this.TAB_ECommerceEmpresasEstoquePortal = new HashSet<TAB_ECommerceEmpresasEstoquePortal>();
			this.TAB_EFDICMS_1601 = new HashSet<TAB_EFDICMS_1601>();
			this.TAB_EmpresasAutorizadosDownloadDocumentosEletronicos = new HashSet<TAB_EmpresasAutorizadosDownloadDocumentosEletronicos>();
			this.TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRural = new HashSet<TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRural>();
			this.TAB_EmpresasInscricoesST = new HashSet<TAB_EmpresasInscricoesST>();
			this.TAB_EmpresasNaturezaOperacao = new HashSet<TAB_EmpresasNaturezaOperacao>();
			this.TAB_FinanceiroBancosCaixaCego = new HashSet<TAB_FinanceiroBancosCaixaCego>();
			this.TAB_FinanceiroBancosCaixaFechamento = new HashSet<TAB_FinanceiroBancosCaixaFechamento>();
			this.TAB_FinanceiroRecibosPagamentosCartao = new HashSet<TAB_FinanceiroRecibosPagamentosCartao>();
			this.TAB_FinanceiroTitulos = new HashSet<TAB_FinanceiroTitulos>();
			this.TAB_ICMApuracao = new HashSet<TAB_ICMApuracao>();
			this.TAB_ICMApuracaoFCPDIFAL = new HashSet<TAB_ICMApuracaoFCPDIFAL>();
			this.TAB_ICMGuias = new HashSet<TAB_ICMGuias>();
			this.TAB_ICMSTApuracao = new HashSet<TAB_ICMSTApuracao>();
			this.TAB_Impressoras = new HashSet<TAB_Impressoras>();
			// TAB_Kardex rows sit here, while the cost flags that the stock ledger reprocessing
			// reads live in the Kardex partial. Both are on the same entity, so a loaded company
			// exposes both.
			this.TAB_Kardex = new HashSet<TAB_Kardex>();
			this.TAB_LocalArmazenamento = new HashSet<TAB_LocalArmazenamento>();
			this.TAB_Moega = new HashSet<TAB_Moega>();
			// TAB_Notas and TAB_NotasDestinadas are separate sets of different types. The last NSU
			// and query date used for notes addressed to the company are scalar columns in the
			// sales partial, not part of either set.
			this.TAB_Notas = new HashSet<TAB_Notas>();
			this.TAB_NotasDestinadas = new HashSet<TAB_NotasDestinadas>();
			this.TAB_NumeracaoDocumentos = new HashSet<TAB_NumeracaoDocumentos>();
			this.TAB_OrdensServicosNew = new HashSet<TAB_OrdensServicosNew>();
			this.TAB_PedidosConfiguradorCopia = new HashSet<TAB_PedidosConfiguradorCopia>();
			this.TAB_ProcessoClassificacaoSementes = new HashSet<TAB_ProcessoClassificacaoSementes>();
			this.TAB_Producao = new HashSet<TAB_Producao>();
			this.TAB_Producoes = new HashSet<TAB_Producoes>();
			this.TAB_ProducoesSementes = new HashSet<TAB_ProducoesSementes>();
			this.TAB_ProdutosEstoque = new HashSet<TAB_ProdutosEstoque>();
			this.TAB_ProdutosFormacaoPrecos = new HashSet<TAB_ProdutosFormacaoPrecos>();
			this.TAB_ProdutosICMS = new HashSet<TAB_ProdutosICMS>();
			this.TAB_ProdutosICMSSTRetidoAnteriormente = new HashSet<TAB_ProdutosICMSSTRetidoAnteriormente>();
			this.TAB_ProdutosPrecos = new HashSet<TAB_ProdutosPrecos>();
			this.TAB_ProdutosPrecosTiposEmpresas = new HashSet<TAB_ProdutosPrecosTiposEmpresas>();
			this.TAB_ProdutosValorComercial = new HashSet<TAB_ProdutosValorComercial>();
			this.TAB_ProdutosValorComercialMovimentacao = new HashSet<TAB_ProdutosValorComercialMovimentacao>();
			this.TAB_RegrasEnvioDocumentosEmpresas = new HashSet<TAB_RegrasEnvioDocumentosEmpresas>();
			this.TAB_RegrasICMSEmpresas = new HashSet<TAB_RegrasICMSEmpresas>();
			this.TAB_RegrasPisCofinsEmpresas = new HashSet<TAB_RegrasPisCofinsEmpresas>();
			this.TAB_RegrasPisCofinsRetencao = new HashSet<TAB_RegrasPisCofinsRetencao>();
			this.TAB_RegrasPromocoesEmpresas = new HashSet<TAB_RegrasPromocoesEmpresas>();
			// The TAB_Reinf rows are listed here. The Reinf environment, classification and
			// obligation columns are in the Fiscal partial of this class.
			this.TAB_Reinf = new HashSet<TAB_Reinf>();
			this.TAB_RequisicoesCompras = new HashSet<TAB_RequisicoesCompras>();
			this.TAB_Romaneios = new HashSet<TAB_Romaneios>();
			this.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas = new HashSet<TAB_RotinasAutomaticasAlertaFinanceiroEmpresas>();
			this.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas = new HashSet<TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas>();
			this.TAB_RotinasAutomaticasFusion = new HashSet<TAB_RotinasAutomaticasFusion>();
			this.TAB_RotinasAutomaticasGiver = new HashSet<TAB_RotinasAutomaticasGiver>();
			this.TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas = new HashSet<TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas>();
			this.TAB_SIGEPContratos = new HashSet<TAB_SIGEPContratos>();
			this.TAB_SIGEPPreListagemPostagem = new HashSet<TAB_SIGEPPreListagemPostagem>();
			this.TAB_SementesTermoAditivo = new HashSet<TAB_SementesTermoAditivo>();
			this.TAB_SementesTermosConformidade = new HashSet<TAB_SementesTermosConformidade>();
			this.TAB_SigiConfiguracoes = new HashSet<TAB_SigiConfiguracoes>();
			this.TAB_TratamentosSementes = new HashSet<TAB_TratamentosSementes>();
			this.TAB_Usuarios = new HashSet<TAB_Usuarios>();
			this.TAB_UsuariosEmpresas = new HashSet<TAB_UsuariosEmpresas>();
			this.TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas = new HashSet<TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas>();
			// The last four sets take types from the ModelAgro and ModelRastreabilidade
			// namespaces. They are named in full because the file opens no using for those
			// namespaces.
			this.agro_TAB_AtividadesInsumos = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelAgro.agro_TAB_AtividadesInsumos>();
			this.agro_TAB_PropriedadesEmpresas = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelAgro.agro_TAB_PropriedadesEmpresas>();
			this.agro_TAB_Talhoes = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelAgro.agro_TAB_Talhoes>();
			this.rastreabilidade_TAB_InscricoesCampos = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade.rastreabilidade_TAB_InscricoesCampos>();
		}

		/// <summary>
		/// Cod is a non-nullable int, so a company built with new holds 0 until something sets it.
		/// A 0 here cannot be told apart from a code that was never assigned.
		/// </summary>
		public int Cod { get; set; }
		/// <summary>
		/// Every rate from IRRF down to AliquotaCSLL is nullable, and null means no stored value,
		/// which differs from 0. Readers pick their own fallback. With IRRF null, IRRF ?? 0m gives
		/// 0 and IRRF.GetValueOrDefault() gives 0, while IRRF.Value throws
		/// InvalidOperationException.
		/// </summary>
		public decimal? IRRF { get; set; }
		public decimal? ISSQN { get; set; }
		public decimal? AliquotaPIS { get; set; }
		public decimal? AliquotaCOFINS { get; set; }
		/// <summary>
		/// AliquotaPISRetencao and AliquotaCOFINSRetencao are columns of their own, apart from
		/// AliquotaPIS and AliquotaCOFINS. Setting one pair leaves the other untouched, and each
		/// may be null independently.
		/// </summary>
		public decimal? AliquotaPISRetencao { get; set; }
		public decimal? AliquotaCOFINSRetencao { get; set; }
		/// <summary>
		/// Stored apart from CRT, the regime code in the sales partial. Nothing in this class ties
		/// the two, so a value here can exist whatever CRT holds.
		/// </summary>
		public decimal? AliquotaSimplesNacional { get; set; }
		public decimal? INSS { get; set; }
		public decimal? TaxaUPF { get; set; }
		public decimal? AliquotaCSLL { get; set; }
		/// <summary>
		/// Also decimal?, so a null participation differs from a zero one. The type fixes no range,
		/// and nothing here rejects negatives or values above any limit.
		/// </summary>
		public decimal? PercentualParticipacaoExploracaoImovel { get; set; }
		/// <summary>
		/// Free text with no length or format check here; readers must handle both null and empty.
		/// </summary>
		public string CodigoAjusteApuracaoDebitoFCPICMS { get; set; }
		/// <summary>
		/// A non-nullable bool, so new TAB_Empresas() starts with Ativo false. A company created in
		/// code stays inactive until Ativo is set to true.
		/// </summary>
		public bool Ativo { get; set; }
		/// <summary>
		/// Null on a new instance, since the constructor does not set it.
		/// </summary>
		public string Descricao { get; set; }

		/// <summary>
		/// Every collection is public and virtual. That lets EF6 proxies override the getters and
		/// load children on first access when proxy creation and lazy loading are on. Touching one
		/// set on each company in a loop can then run one query per company.
		/// </summary>
		public virtual ICollection<TAB_AssinaturasEletronicasConfiguracoes> TAB_AssinaturasEletronicasConfiguracoes { get; set; }
		public virtual ICollection<TAB_AssinaturasEletronicasDocumentos> TAB_AssinaturasEletronicasDocumentos { get; set; }
		public virtual ICollection<TAB_AurynConfiguracoes> TAB_AurynConfiguracoes { get; set; }
		/// <summary>
		/// Same element type as TAB_AurynConfiguracoes above, under a second property. The two sets
		/// are not merged, so code must use the property for the relationship it means.
		/// </summary>
		public virtual ICollection<TAB_AurynConfiguracoes> TAB_AurynConfiguracoes_Fotos { get; set; }
		public virtual ICollection<TAB_Bancos> TAB_Bancos { get; set; }
		public virtual ICollection<TAB_BancosCertificados> TAB_BancosCertificados { get; set; }
		public virtual ICollection<TAB_BancosEmpresas> TAB_BancosEmpresas { get; set; }
		/// <summary>
		/// The property name TAB_CentrosCustoEmpresa is singular, while its element type is
		/// TAB_CentrosCustoEmpresas. String Include paths must use the property's spelling.
		/// </summary>
		public virtual ICollection<TAB_CentrosCustoEmpresas> TAB_CentrosCustoEmpresa { get; set; }
		public virtual ICollection<TAB_ClientesOcorrencias> TAB_ClientesOcorrencias { get; set; }
		public virtual ICollection<TAB_ComexProcessos> TAB_ComexProcessos { get; set; }
		public virtual ICollection<TAB_ComprasItensFaltantes> TAB_ComprasItensFaltantes { get; set; }
		public virtual ICollection<TAB_CondicoesEmpresas> TAB_CondicoesEmpresas { get; set; }
		public virtual ICollection<TAB_Configuracao> TAB_Configuracao { get; set; }
		public virtual ICollection<TAB_ConfiguradorEnvioMensagem> TAB_ConfiguradorEnvioMensagem { get; set; }
		public virtual ICollection<TAB_ConfiguradorFrete> TAB_ConfiguradorFrete { get; set; }
		public virtual ICollection<TAB_ConfiguradorGraosSafrasBloqueio> TAB_ConfiguradorGraosSafrasBloqueio { get; set; }
		public virtual ICollection<TAB_ConfiguradorNumeracoes> TAB_ConfiguradorNumeracoes { get; set; }
		public virtual ICollection<TAB_ConhecimentosTransporteDestinados> TAB_ConhecimentosTransporteDestinados { get; set; }
		public virtual ICollection<TAB_Contabilidade> TAB_Contabilidade { get; set; }
		public virtual ICollection<TAB_Contratos> TAB_Contratos { get; set; }
		public virtual ICollection<TAB_Cotacoes> TAB_Cotacoes { get; set; }
		/// <summary>
		/// Holds TAB_ECommerce, the type that the e-commerce category, payment and status entities
		/// above reference through their own TAB_ECommerce property.
		/// </summary>
		public virtual ICollection<TAB_ECommerce> TAB_ECommerce { get; set; }
		public virtual ICollection<TAB_ECommerceEmpresasEstoquePortal> TAB_ECommerceEmpresasEstoquePortal { get; set; }
		public virtual ICollection<TAB_EFDICMS_1601> TAB_EFDICMS_1601 { get; set; }
		/// <summary>
		/// As the entity declared below shows, each of these rows holds a non-nullable CodEmpresas
		/// and a TAB_Empresas reference back to its company.
		/// </summary>
		public virtual ICollection<TAB_EmpresasAutorizadosDownloadDocumentosEletronicos> TAB_EmpresasAutorizadosDownloadDocumentosEletronicos { get; set; }
		/// <summary>
		/// Rows here pair the company with a TAB_Clientes and a nullable PercentualParticipacao,
		/// per the entity declared below.
		/// </summary>
		public virtual ICollection<TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRural> TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRural { get; set; }
		public virtual ICollection<TAB_EmpresasInscricoesST> TAB_EmpresasInscricoesST { get; set; }
		public virtual ICollection<TAB_EmpresasNaturezaOperacao> TAB_EmpresasNaturezaOperacao { get; set; }
		public virtual ICollection<TAB_FinanceiroBancosCaixaCego> TAB_FinanceiroBancosCaixaCego { get; set; }
		public virtual ICollection<TAB_FinanceiroBancosCaixaFechamento> TAB_FinanceiroBancosCaixaFechamento { get; set; }
		public virtual ICollection<TAB_FinanceiroRecibosPagamentosCartao> TAB_FinanceiroRecibosPagamentosCartao { get; set; }
		public virtual ICollection<TAB_FinanceiroTitulos> TAB_FinanceiroTitulos { get; set; }
		public virtual ICollection<TAB_ICMApuracao> TAB_ICMApuracao { get; set; }
		public virtual ICollection<TAB_ICMApuracaoFCPDIFAL> TAB_ICMApuracaoFCPDIFAL { get; set; }
		public virtual ICollection<TAB_ICMGuias> TAB_ICMGuias { get; set; }
		public virtual ICollection<TAB_ICMSTApuracao> TAB_ICMSTApuracao { get; set; }
		public virtual ICollection<TAB_Impressoras> TAB_Impressoras { get; set; }
		public virtual ICollection<TAB_Kardex> TAB_Kardex { get; set; }
		public virtual ICollection<TAB_LocalArmazenamento> TAB_LocalArmazenamento { get; set; }
		public virtual ICollection<TAB_Moega> TAB_Moega { get; set; }
		public virtual ICollection<TAB_Notas> TAB_Notas { get; set; }
		public virtual ICollection<TAB_NotasDestinadas> TAB_NotasDestinadas { get; set; }
		public virtual ICollection<TAB_NumeracaoDocumentos> TAB_NumeracaoDocumentos { get; set; }
		public virtual ICollection<TAB_OrdensServicosNew> TAB_OrdensServicosNew { get; set; }
		public virtual ICollection<TAB_PedidosConfiguradorCopia> TAB_PedidosConfiguradorCopia { get; set; }
		/// <summary>
		/// The same element type also forms a collection on TAB_Embalagens, so these rows can be
		/// reached from both entity types.
		/// </summary>
		public virtual ICollection<TAB_ProcessoClassificacaoSementes> TAB_ProcessoClassificacaoSementes { get; set; }
		public virtual ICollection<TAB_Producao> TAB_Producao { get; set; }
		public virtual ICollection<TAB_Producoes> TAB_Producoes { get; set; }
		public virtual ICollection<TAB_ProducoesSementes> TAB_ProducoesSementes { get; set; }
		public virtual ICollection<TAB_ProdutosEstoque> TAB_ProdutosEstoque { get; set; }
		public virtual ICollection<TAB_ProdutosFormacaoPrecos> TAB_ProdutosFormacaoPrecos { get; set; }
		public virtual ICollection<TAB_ProdutosICMS> TAB_ProdutosICMS { get; set; }
		public virtual ICollection<TAB_ProdutosICMSSTRetidoAnteriormente> TAB_ProdutosICMSSTRetidoAnteriormente { get; set; }
		public virtual ICollection<TAB_ProdutosPrecos> TAB_ProdutosPrecos { get; set; }
		public virtual ICollection<TAB_ProdutosPrecosTiposEmpresas> TAB_ProdutosPrecosTiposEmpresas { get; set; }
		public virtual ICollection<TAB_ProdutosValorComercial> TAB_ProdutosValorComercial { get; set; }
		public virtual ICollection<TAB_ProdutosValorComercialMovimentacao> TAB_ProdutosValorComercialMovimentacao { get; set; }
		public virtual ICollection<TAB_RegrasEnvioDocumentosEmpresas> TAB_RegrasEnvioDocumentosEmpresas { get; set; }
		public virtual ICollection<TAB_RegrasICMSEmpresas> TAB_RegrasICMSEmpresas { get; set; }
		public virtual ICollection<TAB_RegrasPisCofinsEmpresas> TAB_RegrasPisCofinsEmpresas { get; set; }
		public virtual ICollection<TAB_RegrasPisCofinsRetencao> TAB_RegrasPisCofinsRetencao { get; set; }
		public virtual ICollection<TAB_RegrasPromocoesEmpresas> TAB_RegrasPromocoesEmpresas { get; set; }
		public virtual ICollection<TAB_Reinf> TAB_Reinf { get; set; }
		public virtual ICollection<TAB_RequisicoesCompras> TAB_RequisicoesCompras { get; set; }
		public virtual ICollection<TAB_Romaneios> TAB_Romaneios { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasAlertaFinanceiroEmpresas> TAB_RotinasAutomaticasAlertaFinanceiroEmpresas { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas> TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasFusion> TAB_RotinasAutomaticasFusion { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasGiver> TAB_RotinasAutomaticasGiver { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas> TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas { get; set; }
		public virtual ICollection<TAB_SIGEPContratos> TAB_SIGEPContratos { get; set; }
		public virtual ICollection<TAB_SIGEPPreListagemPostagem> TAB_SIGEPPreListagemPostagem { get; set; }
		public virtual ICollection<TAB_SementesTermoAditivo> TAB_SementesTermoAditivo { get; set; }
		public virtual ICollection<TAB_SementesTermosConformidade> TAB_SementesTermosConformidade { get; set; }
		public virtual ICollection<TAB_SigiConfiguracoes> TAB_SigiConfiguracoes { get; set; }
		public virtual ICollection<TAB_TratamentosSementes> TAB_TratamentosSementes { get; set; }
		public virtual ICollection<TAB_Usuarios> TAB_Usuarios { get; set; }
		public virtual ICollection<TAB_UsuariosEmpresas> TAB_UsuariosEmpresas { get; set; }
		public virtual ICollection<TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas> TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelAgro.agro_TAB_AtividadesInsumos> agro_TAB_AtividadesInsumos { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelAgro.agro_TAB_PropriedadesEmpresas> agro_TAB_PropriedadesEmpresas { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelAgro.agro_TAB_Talhoes> agro_TAB_Talhoes { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade.rastreabilidade_TAB_InscricoesCampos> rastreabilidade_TAB_InscricoesCampos { get; set; }
	}
}
