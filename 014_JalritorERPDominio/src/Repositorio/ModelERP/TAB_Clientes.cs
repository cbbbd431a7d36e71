/*
 * Describes a customer row for Entity Framework: scalar columns for the key, position, credit and
 * billing values and lookup keys, plus navigation properties that reach the rows of other tables
 * tied to the customer. The constructor gives every collection navigation an empty HashSet, so
 * related rows can be added to a freshly created customer before it is saved. The single-valued
 * navigations sit beside the nullable Cod* keys of this class. Each collection is the other side
 * of a key held by another entity, such as CodClientes on TAB_ClientesAreas. More fiscal and sales
 * columns of the same class are declared in its other partial declarations.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Clientes
	{
		/// <summary>
		/// Only the collection navigations are set here. Scalars keep their defaults (Cod is 0 and
		/// every nullable property is null), and the single-valued navigations stay null. EF also
		/// runs this constructor when it materialises a row, so a loaded customer starts with these
		/// empty sets before any related rows are put into them.
		/// </summary>
		public TAB_Clientes()
		{
			// Each set starts empty so code can call Add on a new customer. Without this,
			// cliente.TAB_ClientesEmail.Add(email) on a plain new instance would throw
			// NullReferenceException, because no EF proxy supplies the collection.
			this.TAB_AurynClientes = new HashSet<TAB_AurynClientes>();
			this.TAB_ClientesAreas = new HashSet<TAB_ClientesAreas>();
			this.TAB_ClientesCpfCnpjAutorizadosDowloadDFe = new HashSet<TAB_ClientesCpfCnpjAutorizadosDowloadDFe>();
			this.TAB_ClientesDadosBancarios = new HashSet<TAB_ClientesDadosBancarios>();
			this.TAB_ClientesECommerce = new HashSet<TAB_ClientesECommerce>();
			this.TAB_ClientesEmail = new HashSet<TAB_ClientesEmail>();
			this.TAB_ClientesFuncionarios = new HashSet<TAB_ClientesFuncionarios>();
			this.TAB_ClientesGrupoEconomico = new HashSet<TAB_ClientesGrupoEconomico>();
			this.TAB_ClientesGrupoEconomico_Grupo = new HashSet<TAB_ClientesGrupoEconomico>();
			this.TAB_ClientesInscricoes = new HashSet<TAB_ClientesInscricoes>();
			this.TAB_ClientesLimiteCreditoHistorico = new HashSet<TAB_ClientesLimiteCreditoHistorico>();
			this.TAB_ClientesLocaisAplicacao = new HashSet<TAB_ClientesLocaisAplicacao>();
			this.TAB_ClientesOcorrencias = new HashSet<TAB_ClientesOcorrencias>();
			this.TAB_ClientesPontosFidelidade = new HashSet<TAB_ClientesPontosFidelidade>();
			this.TAB_ClientesProdutosPrecos = new HashSet<TAB_ClientesProdutosPrecos>();
			this.TAB_ClientesVeiculos = new HashSet<TAB_ClientesVeiculos>();
			this.TAB_ClientesVisitas = new HashSet<TAB_ClientesVisitas>();
			this.TAB_ClientesVisitasCanal = new HashSet<TAB_ClientesVisitas>();
			this.TAB_ComexProcessos_CodAgente = new HashSet<TAB_ComexProcessos>();
			this.TAB_ComexProcessos_CodArmador = new HashSet<TAB_ComexProcessos>();
			this.TAB_ComexProcessos_CodComprador = new HashSet<TAB_ComexProcessos>();
			this.TAB_ComexProcessos_CodExportador = new HashSet<TAB_ComexProcessos>();
			this.TAB_ComexProcessos_CodImportador = new HashSet<TAB_ComexProcessos>();
			this.TAB_Contatos = new HashSet<TAB_Contatos>();
			this.TAB_Contratos = new HashSet<TAB_Contratos>();
			this.TAB_ECommerce = new HashSet<TAB_ECommerce>();
			this.TAB_EFDICMS_1601_Intermediador = new HashSet<TAB_EFDICMS_1601>();
			this.TAB_EFDICMS_1601_Pagamento = new HashSet<TAB_EFDICMS_1601>();
			this.TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRural = new HashSet<TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRural>();
			this.TAB_FinanceiroRecibosPagamentosCartao = new HashSet<TAB_FinanceiroRecibosPagamentosCartao>();
			this.TAB_FinanceiroTitulos = new HashSet<TAB_FinanceiroTitulos>();
			this.TAB_Kardex = new HashSet<TAB_Kardex>();
			this.TAB_MDFeSeguroCarga = new HashSet<TAB_MDFeSeguroCarga>();
			this.TAB_MDFeSeguroCarga_ResponsavelSeguro = new HashSet<TAB_MDFeSeguroCarga>();
			this.TAB_Notas = new HashSet<TAB_Notas>();
			this.TAB_Notas_CodTransportador = new HashSet<TAB_Notas>();
			this.TAB_Objetos = new HashSet<TAB_Objetos>();
			this.TAB_OrdemCompraAcessoExterno = new HashSet<TAB_OrdemCompraAcessoExterno>();
			this.TAB_OrdemCompraClientes = new HashSet<TAB_OrdemCompraClientes>();
			this.TAB_OrdensServicosNew = new HashSet<TAB_OrdensServicosNew>();
			this.TAB_PedidosConfiguradorCopia = new HashSet<TAB_PedidosConfiguradorCopia>();
			this.TAB_ProcessoClassificacaoSementes = new HashSet<TAB_ProcessoClassificacaoSementes>();
			this.TAB_ProducoesSementes = new HashSet<TAB_ProducoesSementes>();
			this.TAB_ProducoesSementesLaboratorio = new HashSet<TAB_ProducoesSementes>();
			this.TAB_ProdutosEstoque = new HashSet<TAB_ProdutosEstoque>();
			this.TAB_ProdutosFornecedores = new HashSet<TAB_ProdutosFornecedores>();
			this.TAB_ProdutosFornecedoresAssociar = new HashSet<TAB_ProdutosFornecedoresAssociar>();
			this.TAB_ProvedoresContatos = new HashSet<TAB_ProvedoresContatos>();
			this.TAB_RegrasAtribuicaoTabelasPrecoClientes = new HashSet<TAB_RegrasAtribuicaoTabelasPrecoClientes>();
			this.TAB_RegrasEnvioDocumentosClientes = new HashSet<TAB_RegrasEnvioDocumentosClientes>();
			this.TAB_RegrasICMSClientes = new HashSet<TAB_RegrasICMSClientes>();
			this.TAB_RegrasPisCofins = new HashSet<TAB_RegrasPisCofins>();
			this.TAB_RegrasPisCofinsRetencao = new HashSet<TAB_RegrasPisCofinsRetencao>();
			this.TAB_Romaneios = new HashSet<TAB_Romaneios>();
			this.TAB_SementesTermosConformidade = new HashSet<TAB_SementesTermosConformidade>();
			this.TAB_SigiClientes = new HashSet<TAB_SigiClientes>();
			this.TAB_Telefones = new HashSet<TAB_Telefones>();
			this.TAB_Usuarios_ContasCRM = new HashSet<TAB_Usuarios>();
			// Types from the sibling model namespaces are written fully qualified because the
			// using directives here import only System namespaces.
			this.agrotoxico_TAB_ReceitaAgronomica = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_ReceitaAgronomica>();
			this.crm_TAB_BibliotecaConteudo = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_BibliotecaConteudo>();
			this.crm_TAB_Projetos = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_Projetos>();
			this.frota_TAB_Rotas_PontosClientes = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelFrota.frota_TAB_Rotas_PontosClientes>();
			this.rastreabilidade_TAB_InscricoesCampos = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade.rastreabilidade_TAB_InscricoesCampos>();
			this.rastreabilidade_TAB_LaudosVistorias = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade.rastreabilidade_TAB_LaudosVistorias>();
			this.sellout_TAB_ProdutosEstoqueClientes = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelSellOut.sellout_TAB_ProdutosEstoqueClientes>();
		}

		/// <summary>
		/// The customer's key. Related entities in this document store it in their CodClientes
		/// property, for example TAB_ClientesAreas, TAB_ClientesEmail and
		/// TAB_ClientesLimiteCreditoHistorico. It is 0 on a new instance.
		/// </summary>
		public int Cod { get; set; }
		/// <summary>
		/// Latitude and Longitude are nullable separately, so one can be set without the other, and
		/// code that uses a position should check both. TAB_ClientesInscricoes and
		/// TAB_ClientesEnderecos carry their own pairs.
		/// </summary>
		public decimal? Latitude { get; set; }
		public decimal? Longitude { get; set; }
		/// <summary>
		/// Null and 0 are different values here. Rows in TAB_ClientesLimiteCreditoHistorico carry
		/// their own LimiteCredito, Validade and CodUsuarios, and nothing in this class keeps them
		/// in step with this column.
		/// </summary>
		public decimal? LimiteCredito { get; set; }
		/// <summary>
		/// The nullable decimals from here through PercentualDescontoFinanceiro have no value until
		/// set. C# lifted arithmetic turns null into null: ValorFrete + 10 is null when ValorFrete
		/// is null. Callers must therefore choose a default, such as ValorFrete ?? 0.
		/// </summary>
		public decimal? ValorDespesasAcessoriasNotaFiscal { get; set; }
		public decimal? ToleranciaAtrazoTitulos { get; set; }
		public decimal? AliquotaIRRF { get; set; }
		public decimal? ValorFrete { get; set; }
		public string InscricaoSuframa { get; set; }
		public decimal? PercentualDescontoFinanceiro { get; set; }
		public int? CodEcommerceUltimaAlteracao { get; set; }
		public int? CodUsuariosUltimaAlteracao { get; set; }
		/// <summary>
		/// Each nullable Cod* key from here down, CodCidades included, means no related row when it
		/// is null. CodClientesCategoria has no navigation in this class.
		/// </summary>
		public int? CodRotas { get; set; }
		public int? CodClientesAtividadeFiscal { get; set; }
		public int? CodClientesSituacao { get; set; }
		public int? TipoAssociacaoProduto { get; set; }
		public string Descricao { get; set; }
		/// <summary>
		/// A bool? with three states. A test such as TipoPessoa == true treats null the same as
		/// false.
		/// </summary>
		public bool? TipoPessoa { get; set; }
		public int? CodCidades { get; set; }
		public int? CodClientesCategoria { get; set; }

		/// <summary>
		/// The attribute names CodCidades as this navigation's foreign key. None of the other
		/// single-valued navigations carries an attribute.
		/// </summary>
		[System.ComponentModel.DataAnnotations.Schema.ForeignKey("CodCidades")]
		public virtual TAB_Cidades TAB_Cidades { get; set; }
		/// <summary>
		/// Virtual navigations let EF proxies load the related row on first access when lazy
		/// loading is enabled. On a plain new instance, or with lazy loading off, they stay null
		/// until assigned or loaded with Include.
		/// </summary>
		public virtual TAB_ClientesAtividadeFiscal TAB_ClientesAtividadeFiscal { get; set; }
		public virtual TAB_ClientesSituacao TAB_ClientesSituacao { get; set; }
		/// <summary>
		/// A single reference to TAB_ECommerce. This relationship is separate from the
		/// TAB_ECommerce collection further down.
		/// </summary>
		public virtual TAB_ECommerce TAB_Ecommerce_CodEcommerceUltimaAlteracao { get; set; }
		public virtual TAB_Rotas TAB_Rotas { get; set; }
		/// <summary>
		/// Likewise separate from the TAB_Usuarios_ContasCRM collection, which has the same element
		/// type.
		/// </summary>
		public virtual TAB_Usuarios TAB_Usuarios_UsuarioUltimaAlteracao { get; set; }
		/// <summary>
		/// Virtual collections let an EF proxy load the related rows on first access when lazy
		/// loading is enabled. On a plain new instance they hold only what code adds.
		/// </summary>
		public virtual ICollection<TAB_AurynClientes> TAB_AurynClientes { get; set; }
		public virtual ICollection<TAB_ClientesAreas> TAB_ClientesAreas { get; set; }
		public virtual ICollection<TAB_ClientesCpfCnpjAutorizadosDowloadDFe> TAB_ClientesCpfCnpjAutorizadosDowloadDFe { get; set; }
		public virtual ICollection<TAB_ClientesDadosBancarios> TAB_ClientesDadosBancarios { get; set; }
		public virtual ICollection<TAB_ClientesECommerce> TAB_ClientesECommerce { get; set; }
		public virtual ICollection<TAB_ClientesEmail> TAB_ClientesEmail { get; set; }
		public virtual ICollection<TAB_ClientesFuncionarios> TAB_ClientesFuncionarios { get; set; }
		public virtual ICollection<TAB_ClientesGrupoEconomico> TAB_ClientesGrupoEconomico { get; set; }
		/// <summary>
		/// A second set of TAB_ClientesGrupoEconomico. That entity refers to customers through both
		/// CodClientes and CodClientesGrupoEconomico, so a customer can sit on either side of a
		/// link, and each side needs its own set.
		/// </summary>
		public virtual ICollection<TAB_ClientesGrupoEconomico> TAB_ClientesGrupoEconomico_Grupo { get; set; }
		public virtual ICollection<TAB_ClientesInscricoes> TAB_ClientesInscricoes { get; set; }
		public virtual ICollection<TAB_ClientesLimiteCreditoHistorico> TAB_ClientesLimiteCreditoHistorico { get; set; }
		public virtual ICollection<TAB_ClientesLocaisAplicacao> TAB_ClientesLocaisAplicacao { get; set; }
		public virtual ICollection<TAB_ClientesOcorrencias> TAB_ClientesOcorrencias { get; set; }
		public virtual ICollection<TAB_ClientesPontosFidelidade> TAB_ClientesPontosFidelidade { get; set; }
		public virtual ICollection<TAB_ClientesProdutosPrecos> TAB_ClientesProdutosPrecos { get; set; }
		public virtual ICollection<TAB_ClientesVeiculos> TAB_ClientesVeiculos { get; set; }
		public virtual ICollection<TAB_ClientesVisitas> TAB_ClientesVisitas { get; set; }
		/// <summary>
		/// TAB_ClientesVisitas likewise refers to customers twice, through CodClientes and
		/// CodClientesCanal. A visit can therefore be reached from the sets of two different
		/// customers.
		/// </summary>
		public virtual ICollection<TAB_ClientesVisitas> TAB_ClientesVisitasCanal { get; set; }
		/// <summary>
		/// Five relationships with the same element type, one per name suffix. A process found in
		/// one of these sets is not thereby in the others.
		/// </summary>
		public virtual ICollection<TAB_ComexProcessos> TAB_ComexProcessos_CodAgente { get; set; }
		public virtual ICollection<TAB_ComexProcessos> TAB_ComexProcessos_CodArmador { get; set; }
		public virtual ICollection<TAB_ComexProcessos> TAB_ComexProcessos_CodComprador { get; set; }
		public virtual ICollection<TAB_ComexProcessos> TAB_ComexProcessos_CodExportador { get; set; }
		public virtual ICollection<TAB_ComexProcessos> TAB_ComexProcessos_CodImportador { get; set; }
		public virtual ICollection<TAB_Contatos> TAB_Contatos { get; set; }
		public virtual ICollection<TAB_Contratos> TAB_Contratos { get; set; }
		public virtual ICollection<TAB_ECommerce> TAB_ECommerce { get; set; }
		public virtual ICollection<TAB_EFDICMS_1601> TAB_EFDICMS_1601_Intermediador { get; set; }
		/// <summary>
		/// Two distinct relationships to TAB_EFDICMS_1601. The same pattern holds for the other
		/// same-typed pairs below: TAB_MDFeSeguroCarga, TAB_Notas and TAB_ProducoesSementes.
		/// </summary>
		public virtual ICollection<TAB_EFDICMS_1601> TAB_EFDICMS_1601_Pagamento { get; set; }
		public virtual ICollection<TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRural> TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRural { get; set; }
		public virtual ICollection<TAB_FinanceiroRecibosPagamentosCartao> TAB_FinanceiroRecibosPagamentosCartao { get; set; }
		public virtual ICollection<TAB_FinanceiroTitulos> TAB_FinanceiroTitulos { get; set; }
		public virtual ICollection<TAB_Kardex> TAB_Kardex { get; set; }
		public virtual ICollection<TAB_MDFeSeguroCarga> TAB_MDFeSeguroCarga { get; set; }
		public virtual ICollection<TAB_MDFeSeguroCarga> TAB_MDFeSeguroCarga_ResponsavelSeguro { get; set; }
		public virtual ICollection<TAB_Notas> TAB_Notas { get; set; }
		public virtual ICollection<TAB_Notas> TAB_Notas_CodTransportador { get; set; }
		public virtual ICollection<TAB_Objetos> TAB_Objetos { get; set; }
		public virtual ICollection<TAB_OrdemCompraAcessoExterno> TAB_OrdemCompraAcessoExterno { get; set; }
		public virtual ICollection<TAB_OrdemCompraClientes> TAB_OrdemCompraClientes { get; set; }
		public virtual ICollection<TAB_OrdensServicosNew> TAB_OrdensServicosNew { get; set; }
		public virtual ICollection<TAB_PedidosConfiguradorCopia> TAB_PedidosConfiguradorCopia { get; set; }
		public virtual ICollection<TAB_ProcessoClassificacaoSementes> TAB_ProcessoClassificacaoSementes { get; set; }
		public virtual ICollection<TAB_ProducoesSementes> TAB_ProducoesSementes { get; set; }
		public virtual ICollection<TAB_ProducoesSementes> TAB_ProducoesSementesLaboratorio { get; set; }
		public virtual ICollection<TAB_ProdutosEstoque> TAB_ProdutosEstoque { get; set; }
		public virtual ICollection<TAB_ProdutosFornecedores> TAB_ProdutosFornecedores { get; set; }
		public virtual ICollection<TAB_ProdutosFornecedoresAssociar> TAB_ProdutosFornecedoresAssociar { get; set; }
		public virtual ICollection<TAB_ProvedoresContatos> TAB_ProvedoresContatos { get; set; }
		public virtual ICollection<TAB_RegrasAtribuicaoTabelasPrecoClientes> TAB_RegrasAtribuicaoTabelasPrecoClientes { get; set; }
		public virtual ICollection<TAB_RegrasEnvioDocumentosClientes> TAB_RegrasEnvioDocumentosClientes { get; set; }
		public virtual ICollection<TAB_RegrasICMSClientes> TAB_RegrasICMSClientes { get; set; }
		public virtual ICollection<TAB_RegrasPisCofins> TAB_RegrasPisCofins { get; set; }
		public virtual ICollection<TAB_RegrasPisCofinsRetencao> TAB_RegrasPisCofinsRetencao { get; set; }
		public virtual ICollection<TAB_Romaneios> TAB_Romaneios { get; set; }
		public virtual ICollection<TAB_SementesTermosConformidade> TAB_SementesTermosConformidade { get; set; }
		public virtual ICollection<TAB_SigiClientes> TAB_SigiClientes { get; set; }
		public virtual ICollection<TAB_Telefones> TAB_Telefones { get; set; }
		public virtual ICollection<TAB_Usuarios> TAB_Usuarios_ContasCRM { get; set; }
		/// <summary>
		/// Cross-namespace collections. Moving one of these types to another namespace means
		/// updating both this property and the constructor line that creates its set.
		/// </summary>
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_ReceitaAgronomica> agrotoxico_TAB_ReceitaAgronomica { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_BibliotecaConteudo> crm_TAB_BibliotecaConteudo { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_Projetos> crm_TAB_Projetos { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelFrota.frota_TAB_Rotas_PontosClientes> frota_TAB_Rotas_PontosClientes { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade.rastreabilidade_TAB_InscricoesCampos> rastreabilidade_TAB_InscricoesCampos { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade.rastreabilidade_TAB_LaudosVistorias> rastreabilidade_TAB_LaudosVistorias { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelSellOut.sellout_TAB_ProdutosEstoqueClientes> sellout_TAB_ProdutosEstoqueClientes { get; set; }
	}
}
