/*
 * Entity Framework product row holding mostly nullable decimal columns plus some text, int and
 * bool columns, a handful of single virtual references such as TAB_ProdutosMarcas,
 * TAB_ProdutosGrupos and TAB_ProdutosCategoriaFiscal, and 71 virtual collections of rows from
 * other tables, some of them in the agrotoxico, CRM, fleet, traceability and sell-out models. The
 * constructor fills every one of those collections with an empty HashSet before any other code
 * touches the object. Nullable columns keep null apart from zero or false, and every caller that
 * reads them has to deal with that.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Produtos
	{
		/// <summary>
		/// Gives each of the 71 collection navigations its own empty HashSet, so code that builds a
		/// new product can call Add on any of them before the first save without a null check. The
		/// sets are only a starting value: every setter is public, so code that assigns null or
		/// another collection replaces them.
		/// </summary>
		public TAB_Produtos()
		{
			this.TAB_AgendamentoEntregaItens = new HashSet<TAB_AgendamentoEntregaItens>();
			this.TAB_AurynProdutos = new HashSet<TAB_AurynProdutos>();
			this.TAB_ClientesProdutosPrecos = new HashSet<TAB_ClientesProdutosPrecos>();
			this.TAB_ComexProcessosProdutos = new HashSet<TAB_ComexProcessosProdutos>();
			this.TAB_ComprasItensFaltantes = new HashSet<TAB_ComprasItensFaltantes>();
			this.TAB_Contratos = new HashSet<TAB_Contratos>();
			// Two separate sets of the same TAB_Contratos type: each is the end of its own
			// relationship from TAB_Contratos to the product, so a contract added to
			// TAB_ContratosFaturamentoVenda does not appear in TAB_Contratos, and the two need not
			// hold the same rows.
			this.TAB_ContratosFaturamentoVenda = new HashSet<TAB_Contratos>();
			this.TAB_ContratosItensAtendidos = new HashSet<TAB_ContratosItensAtendidos>();
			this.TAB_Kardex = new HashSet<TAB_Kardex>();
			this.TAB_NotasImpostosProvenienteDocumentoFiscal = new HashSet<TAB_NotasImpostosProvenienteDocumentoFiscal>();
			this.TAB_NotasItens = new HashSet<TAB_NotasItens>();
			this.TAB_OrdemCompraItens = new HashSet<TAB_OrdemCompraItens>();
			this.TAB_OrdensServicosNewProdutos = new HashSet<TAB_OrdensServicosNewProdutos>();
			this.TAB_OrdensServicosNewProdutosComponentes = new HashSet<TAB_OrdensServicosNewProdutosComponentes>();
			this.TAB_OrdensServicosNewProdutosComposicoes = new HashSet<TAB_OrdensServicosNewProdutosComposicoes>();
			this.TAB_PedidosItensComponentes = new HashSet<TAB_PedidosItensComponentes>();
			this.TAB_PedidosItensFasesObra = new HashSet<TAB_PedidosItensFasesObra>();
			this.TAB_PedidosItens_ProdutosKitPai = new HashSet<TAB_PedidosItens>();
			this.TAB_PedidosRupturas = new HashSet<TAB_PedidosRupturas>();
			this.TAB_PeriodosPremiacoesProdutos = new HashSet<TAB_PeriodosPremiacoesProdutos>();
			this.TAB_PreVendaDevolucaoItens = new HashSet<TAB_PreVendaDevolucaoItens>();
			this.TAB_PreVendaItens_ProdutosKitPai = new HashSet<TAB_PreVendaItens>();
			this.TAB_ProcessoClassificacaoSementes = new HashSet<TAB_ProcessoClassificacaoSementes>();
			this.TAB_Producao = new HashSet<TAB_Producao>();
			this.TAB_Producoes = new HashSet<TAB_Producoes>();
			this.TAB_ProducoesComponentes = new HashSet<TAB_ProducoesComponentes>();
			this.TAB_ProducoesSementes = new HashSet<TAB_ProducoesSementes>();
			this.TAB_ProdutosAgrotoxicosIntegracoes = new HashSet<TAB_ProdutosAgrotoxicosIntegracoes>();
			this.TAB_ProdutosAlteracoes = new HashSet<TAB_ProdutosAlteracoes>();
			this.TAB_ProdutosCodigoBarra = new HashSet<TAB_ProdutosCodigoBarra>();
			this.TAB_ProdutosCodigosBeneficioFiscal = new HashSet<TAB_ProdutosCodigosBeneficioFiscal>();
			this.TAB_ProdutosECommerce = new HashSet<TAB_ProdutosECommerce>();
			this.TAB_ProdutosEcommerceImagens = new HashSet<TAB_ProdutosEcommerceImagens>();
			this.TAB_ProdutosEstoque = new HashSet<TAB_ProdutosEstoque>();
			this.TAB_ProdutosFormacaoPrecos = new HashSet<TAB_ProdutosFormacaoPrecos>();
			this.TAB_ProdutosFormulacoes = new HashSet<TAB_ProdutosFormulacoes>();
			this.TAB_ProdutosFormulacoesComponentes = new HashSet<TAB_ProdutosFormulacoesComponentes>();
			// A second set of TAB_ProdutosFormulacoesComponentes beside
			// TAB_ProdutosFormulacoesComponentes: two distinct relationships from that type to the
			// product, kept apart, so a caller must pick the one that matches the link it means.
			this.TAB_ProdutosFormulacoesComponentes_Componentes = new HashSet<TAB_ProdutosFormulacoesComponentes>();
			this.TAB_ProdutosFornecedores = new HashSet<TAB_ProdutosFornecedores>();
			this.TAB_ProdutosFornecedoresAssociar = new HashSet<TAB_ProdutosFornecedoresAssociar>();
			this.TAB_ProdutosGraos = new HashSet<TAB_ProdutosGraos>();
			this.TAB_ProdutosICMS = new HashSet<TAB_ProdutosICMS>();
			this.TAB_ProdutosICMSSTPautaFiscal = new HashSet<TAB_ProdutosICMSSTPautaFiscal>();
			this.TAB_ProdutosICMSSTRetidoAnteriormente = new HashSet<TAB_ProdutosICMSSTRetidoAnteriormente>();
			this.TAB_ProdutosImagens = new HashSet<TAB_ProdutosImagens>();
			this.TAB_ProdutosKit = new HashSet<TAB_ProdutosKit>();
			// TAB_ProdutosKit and TAB_ProdutosKit_Pai likewise are two relationships from
			// TAB_ProdutosKit to the product, each with its own empty set.
			this.TAB_ProdutosKit_Pai = new HashSet<TAB_ProdutosKit>();
			this.TAB_ProdutosPrecos = new HashSet<TAB_ProdutosPrecos>();
			this.TAB_ProdutosPrecosMovimentacoes = new HashSet<TAB_ProdutosPrecosMovimentacoes>();
			this.TAB_ProdutosPrecosRegrasProdutos = new HashSet<TAB_ProdutosPrecosRegrasProdutos>();
			this.TAB_ProdutosSementesIntegracoesEstaduais = new HashSet<TAB_ProdutosSementesIntegracoesEstaduais>();
			this.TAB_ProdutosValorComercial = new HashSet<TAB_ProdutosValorComercial>();
			this.TAB_ProdutosValorComercialMovimentacao = new HashSet<TAB_ProdutosValorComercialMovimentacao>();
			this.TAB_ProdutosVendaCompraFutura = new HashSet<TAB_ProdutosVendaCompraFutura>();
			this.TAB_RegrasEnvioDocumentosProdutos = new HashSet<TAB_RegrasEnvioDocumentosProdutos>();
			this.TAB_RegrasICMS = new HashSet<TAB_RegrasICMS>();
			this.TAB_RegrasPisCofins = new HashSet<TAB_RegrasPisCofins>();
			this.TAB_RegrasPromocoes = new HashSet<TAB_RegrasPromocoes>();
			this.TAB_RequisicoesComprasProdutos = new HashSet<TAB_RequisicoesComprasProdutos>();
			this.TAB_Romaneios = new HashSet<TAB_Romaneios>();
			this.TAB_SementesTermoAditivo = new HashSet<TAB_SementesTermoAditivo>();
			this.TAB_SementesTermosConformidade = new HashSet<TAB_SementesTermosConformidade>();
			this.TAB_SigiProdutos = new HashSet<TAB_SigiProdutos>();
			this.TAB_TratamentosSementes = new HashSet<TAB_TratamentosSementes>();
			// From here on the sets hold types from the ModelAgrotoxico, ModelCRM, ModelFrota,
			// ModelRastreabilidade and ModelSellOut namespaces, written with full names because
			// the file imports only System namespaces.
			this.agrotoxico_TAB_NotasIntegracoes = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_NotasIntegracoes>();
			this.agrotoxico_TAB_Receita = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_Receita>();
			this.agrotoxico_TAB_ReceitaAgronomicaRecomendacoes = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_ReceitaAgronomicaRecomendacoes>();
			this.crm_TAB_AtividadesProdutos = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_AtividadesProdutos>();
			this.frota_TAB_Contas = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelFrota.frota_TAB_Contas>();
			this.rastreabilidade_TAB_InscricoesCampos = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade.rastreabilidade_TAB_InscricoesCampos>();
			this.sellout_TAB_ProdutosEstoqueClientes = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelSellOut.sellout_TAB_ProdutosEstoqueClientes>();
		}

		/// <summary>
		/// Cod is the product's int code. Rows such as TAB_ProdutosAlteracoes and
		/// TAB_ProdutosECommerce carry a CodProdutos int next to their TAB_Produtos reference.
		/// </summary>
		public int Cod { get; set; }
		/// <summary>
		/// All decimal columns here are nullable, so null means no value was stored and differs
		/// from 0. C# lifted arithmetic turns any expression with a null operand into null:
		/// PesoLiquido 2.5 times QuantidadeVenda 4 gives 10, but with QuantidadeVenda null the
		/// result is null. Comparisons such as PesoBruto &gt; 0 are false for null.
		/// </summary>
		public decimal? PesoBruto { get; set; }
		public decimal? PercentualIPI { get; set; }
		public decimal? PesoSaco { get; set; }
		public decimal? PesoLiquido { get; set; }
		public decimal? Peso { get; set; }
		public decimal? CustoCotacaoLiquido { get; set; }
		public decimal? QuantidadeCompra { get; set; }
		public decimal? QuantidadeVenda { get; set; }
		public decimal? PercentualDescontoMaximoPrecos { get; set; }
		public decimal? PercentualCorrecaoPrecos { get; set; }
		public decimal? Altura { get; set; }
		public decimal? Largura { get; set; }
		public decimal? Comprimento { get; set; }
		public decimal? Cubagem { get; set; }
		public decimal? AliquotaISSQN { get; set; }
		public decimal? AliquotaIRRF { get; set; }
		public decimal? MVA { get; set; }
		public decimal? AliquotaPIS { get; set; }
		public decimal? AliquotaCOFINS { get; set; }
		public decimal? BaseCalculoST { get; set; }
		public decimal? ConversorUnidadeVolumeEmbalagem { get; set; }
		public decimal? PrecoPauta { get; set; }
		public decimal? TaxaCDO { get; set; }
		public decimal? QuantidadeProdutosEmbalagem { get; set; }
		public decimal? TaxaFETHAB { get; set; }
		public decimal? TaxaIMAFIR { get; set; }
		public decimal? ConversorUnidadeTributavel { get; set; }
		/// <summary>
		/// CodigoANP is text among the decimals, so leading zeros are kept as entered rather than
		/// lost to a number.
		/// </summary>
		public string CodigoANP { get; set; }
		public decimal? TaxaFUNDERSUL { get; set; }
		public decimal? TaxaFUNDEMS { get; set; }
		public decimal? TaxaIAGRO { get; set; }
		public decimal? TaxaFUNDEINFRA { get; set; }
		/// <summary>
		/// CodProdutosMarcas and CodProdutosGrupos are nullable, so a product may carry neither;
		/// TAB_ProdutosMarcas and TAB_ProdutosGrupos below are the virtual references that bear the
		/// same names.
		/// </summary>
		public int? CodProdutosMarcas { get; set; }
		/// <summary>
		/// Unlike the codes around it, CodCamposEspecificosConfiguradorVenda and
		/// CodProdutosCategoriaFiscal are plain int, so a product built with new and saved without
		/// setting them writes 0, not null.
		/// </summary>
		public int CodCamposEspecificosConfiguradorVenda { get; set; }
		public int? CodProdutosGrupos { get; set; }
		public int CodProdutosCategoriaFiscal { get; set; }
		public int? CodProdutoPai { get; set; }
		public string Descricao { get; set; }
		/// <summary>
		/// Ativo is bool?, so null is neither active nor inactive: Ativo == true and Ativo == false
		/// are both false for null, while !Ativo.Value throws InvalidOperationException.
		/// </summary>
		public bool? Ativo { get; set; }
		/// <summary>
		/// PermiteVendaFracionada is an int?, not a bool, so checks compare it against numbers
		/// rather than against true.
		/// </summary>
		public int? PermiteVendaFracionada { get; set; }

		/// <summary>
		/// Single virtual references stay null until loaded by Include, by explicit load or through
		/// a lazy-loading proxy, or until the context already tracks the related row, even when the
		/// matching code above is set.
		/// </summary>
		public virtual TAB_CamposEspecificosConfigurador TAB_CamposEspecificosConfigurador_Venda { get; set; }
		/// <summary>
		/// The product has no code column for TAB_ProdutosAgrotoxicos, and TAB_ProdutosAgrotoxicos
		/// points back with its own single TAB_Produtos reference. Seen from here, a product has at
		/// most one such row.
		/// </summary>
		public virtual TAB_ProdutosAgrotoxicos TAB_ProdutosAgrotoxicos { get; set; }
		public virtual TAB_ProdutosCategoriaFiscal TAB_ProdutosCategoriaFiscal { get; set; }
		public virtual TAB_ProdutosGrupos TAB_ProdutosGrupos { get; set; }
		public virtual TAB_ProdutosMarcas TAB_ProdutosMarcas { get; set; }
		/// <summary>
		/// Typed as crm_TAB_Produtos from ModelCRM even though it sits next to CodProdutoPai; code
		/// that walks to the parent gets a CRM model object and cannot treat it as a TAB_Produtos.
		/// </summary>
		public virtual Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_Produtos TAB_Produtos_ProdutoPai { get; set; }
		/// <summary>
		/// Collection navigations are virtual ICollection, so Entity Framework can lazy-load each
		/// one on first access when proxies and lazy loading are on. Touching one in a loop over
		/// many products then runs one query per product unless it was loaded with Include.
		/// </summary>
		public virtual ICollection<TAB_AgendamentoEntregaItens> TAB_AgendamentoEntregaItens { get; set; }
		public virtual ICollection<TAB_AurynProdutos> TAB_AurynProdutos { get; set; }
		public virtual ICollection<TAB_ClientesProdutosPrecos> TAB_ClientesProdutosPrecos { get; set; }
		public virtual ICollection<TAB_ComexProcessosProdutos> TAB_ComexProcessosProdutos { get; set; }
		public virtual ICollection<TAB_ComprasItensFaltantes> TAB_ComprasItensFaltantes { get; set; }
		public virtual ICollection<TAB_Contratos> TAB_Contratos { get; set; }
		public virtual ICollection<TAB_Contratos> TAB_ContratosFaturamentoVenda { get; set; }
		public virtual ICollection<TAB_ContratosItensAtendidos> TAB_ContratosItensAtendidos { get; set; }
		public virtual ICollection<TAB_Kardex> TAB_Kardex { get; set; }
		public virtual ICollection<TAB_NotasImpostosProvenienteDocumentoFiscal> TAB_NotasImpostosProvenienteDocumentoFiscal { get; set; }
		public virtual ICollection<TAB_NotasItens> TAB_NotasItens { get; set; }
		public virtual ICollection<TAB_OrdemCompraItens> TAB_OrdemCompraItens { get; set; }
		public virtual ICollection<TAB_OrdensServicosNewProdutos> TAB_OrdensServicosNewProdutos { get; set; }
		public virtual ICollection<TAB_OrdensServicosNewProdutosComponentes> TAB_OrdensServicosNewProdutosComponentes { get; set; }
		public virtual ICollection<TAB_OrdensServicosNewProdutosComposicoes> TAB_OrdensServicosNewProdutosComposicoes { get; set; }
		public virtual ICollection<TAB_PedidosItensComponentes> TAB_PedidosItensComponentes { get; set; }
		public virtual ICollection<TAB_PedidosItensFasesObra> TAB_PedidosItensFasesObra { get; set; }
		public virtual ICollection<TAB_PedidosItens> TAB_PedidosItens_ProdutosKitPai { get; set; }
		public virtual ICollection<TAB_PedidosRupturas> TAB_PedidosRupturas { get; set; }
		public virtual ICollection<TAB_PeriodosPremiacoesProdutos> TAB_PeriodosPremiacoesProdutos { get; set; }
		public virtual ICollection<TAB_PreVendaDevolucaoItens> TAB_PreVendaDevolucaoItens { get; set; }
		public virtual ICollection<TAB_PreVendaItens> TAB_PreVendaItens_ProdutosKitPai { get; set; }
		public virtual ICollection<TAB_ProcessoClassificacaoSementes> TAB_ProcessoClassificacaoSementes { get; set; }
		public virtual ICollection<TAB_Producao> TAB_Producao { get; set; }
		public virtual ICollection<TAB_Producoes> TAB_Producoes { get; set; }
		public virtual ICollection<TAB_ProducoesComponentes> TAB_ProducoesComponentes { get; set; }
		public virtual ICollection<TAB_ProducoesSementes> TAB_ProducoesSementes { get; set; }
		public virtual ICollection<TAB_ProdutosAgrotoxicosIntegracoes> TAB_ProdutosAgrotoxicosIntegracoes { get; set; }
		public virtual ICollection<TAB_ProdutosAlteracoes> TAB_ProdutosAlteracoes { get; set; }
		public virtual ICollection<TAB_ProdutosCodigoBarra> TAB_ProdutosCodigoBarra { get; set; }
		public virtual ICollection<TAB_ProdutosCodigosBeneficioFiscal> TAB_ProdutosCodigosBeneficioFiscal { get; set; }
		public virtual ICollection<TAB_ProdutosECommerce> TAB_ProdutosECommerce { get; set; }
		public virtual ICollection<TAB_ProdutosEcommerceImagens> TAB_ProdutosEcommerceImagens { get; set; }
		public virtual ICollection<TAB_ProdutosEstoque> TAB_ProdutosEstoque { get; set; }
		public virtual ICollection<TAB_ProdutosFormacaoPrecos> TAB_ProdutosFormacaoPrecos { get; set; }
		public virtual ICollection<TAB_ProdutosFormulacoes> TAB_ProdutosFormulacoes { get; set; }
		public virtual ICollection<TAB_ProdutosFormulacoesComponentes> TAB_ProdutosFormulacoesComponentes { get; set; }
		public virtual ICollection<TAB_ProdutosFormulacoesComponentes> TAB_ProdutosFormulacoesComponentes_Componentes { get; set; }
		public virtual ICollection<TAB_ProdutosFornecedores> TAB_ProdutosFornecedores { get; set; }
		public virtual ICollection<TAB_ProdutosFornecedoresAssociar> TAB_ProdutosFornecedoresAssociar { get; set; }
		public virtual ICollection<TAB_ProdutosGraos> TAB_ProdutosGraos { get; set; }
		public virtual ICollection<TAB_ProdutosICMS> TAB_ProdutosICMS { get; set; }
		public virtual ICollection<TAB_ProdutosICMSSTPautaFiscal> TAB_ProdutosICMSSTPautaFiscal { get; set; }
		public virtual ICollection<TAB_ProdutosICMSSTRetidoAnteriormente> TAB_ProdutosICMSSTRetidoAnteriormente { get; set; }
		public virtual ICollection<TAB_ProdutosImagens> TAB_ProdutosImagens { get; set; }
		public virtual ICollection<TAB_ProdutosKit> TAB_ProdutosKit { get; set; }
		public virtual ICollection<TAB_ProdutosKit> TAB_ProdutosKit_Pai { get; set; }
		public virtual ICollection<TAB_ProdutosPrecos> TAB_ProdutosPrecos { get; set; }
		public virtual ICollection<TAB_ProdutosPrecosMovimentacoes> TAB_ProdutosPrecosMovimentacoes { get; set; }
		public virtual ICollection<TAB_ProdutosPrecosRegrasProdutos> TAB_ProdutosPrecosRegrasProdutos { get; set; }
		public virtual ICollection<TAB_ProdutosSementesIntegracoesEstaduais> TAB_ProdutosSementesIntegracoesEstaduais { get; set; }
		public virtual ICollection<TAB_ProdutosValorComercial> TAB_ProdutosValorComercial { get; set; }
		public virtual ICollection<TAB_ProdutosValorComercialMovimentacao> TAB_ProdutosValorComercialMovimentacao { get; set; }
		public virtual ICollection<TAB_ProdutosVendaCompraFutura> TAB_ProdutosVendaCompraFutura { get; set; }
		public virtual ICollection<TAB_RegrasEnvioDocumentosProdutos> TAB_RegrasEnvioDocumentosProdutos { get; set; }
		public virtual ICollection<TAB_RegrasICMS> TAB_RegrasICMS { get; set; }
		public virtual ICollection<TAB_RegrasPisCofins> TAB_RegrasPisCofins { get; set; }
		public virtual ICollection<TAB_RegrasPromocoes> TAB_RegrasPromocoes { get; set; }
		public virtual ICollection<TAB_RequisicoesComprasProdutos> TAB_RequisicoesComprasProdutos { get; set; }
		public virtual ICollection<TAB_Romaneios> TAB_Romaneios { get; set; }
		public virtual ICollection<TAB_SementesTermoAditivo> TAB_SementesTermoAditivo { get; set; }
		public virtual ICollection<TAB_SementesTermosConformidade> TAB_SementesTermosConformidade { get; set; }
		public virtual ICollection<TAB_SigiProdutos> TAB_SigiProdutos { get; set; }
		public virtual ICollection<TAB_TratamentosSementes> TAB_TratamentosSementes { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_NotasIntegracoes> agrotoxico_TAB_NotasIntegracoes { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_Receita> agrotoxico_TAB_Receita { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_ReceitaAgronomicaRecomendacoes> agrotoxico_TAB_ReceitaAgronomicaRecomendacoes { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_AtividadesProdutos> crm_TAB_AtividadesProdutos { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelFrota.frota_TAB_Contas> frota_TAB_Contas { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade.rastreabilidade_TAB_InscricoesCampos> rastreabilidade_TAB_InscricoesCampos { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelSellOut.sellout_TAB_ProdutosEstoqueClientes> sellout_TAB_ProdutosEstoqueClientes { get; set; }
	}
}
