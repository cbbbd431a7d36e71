/*
 * Computes the taxes of a sale item by item and returns one ProdutoImposto per ItemVenda, in the
 * order of Venda.ItensVenda. For each item, Calcular resolves the product, the matching ICMS rule,
 * the interstate rule and the nature-of-operation defaults. It then works out ISSQN, INSS, CSLL,
 * IPI, ICMS (own, ST, FCP, DIFAL, exempted and effective), the Simples Nacional credit, IRRF, the
 * RS reform fund and PIS/COFINS with retentions. Accessory expenses and NFS-e deductions are split
 * across items through two accumulating instance fields, and the last item takes the remainder.
 * After the loop, small retentions are zeroed against company thresholds and ISSQN is re-split so
 * item values add up.
 */
using Evvavex.Util;
using Jalritor.Impostos.Cadastros;
using Jalritor.Impostos.Impostos;
using Jalritor.Impostos.UtilImpostos;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.Impostos
{
	/// <summary>
	/// Holds one sale and computes its taxes through Calcular. The sale is read throughout, and
	/// parts of it are also written: the ST reduction setting, the NFS-e deduction total and, for
	/// one portal client code, product origins.
	/// </summary>
	public class CalculoImposto
	{
		/// <summary>
		/// Set once by the constructor after validation. Every helper reads the sale, client,
		/// nature of operation and rule lists from here, not from parameters.
		/// </summary>
		private Venda Venda = null;
		/// <summary>
		/// Running sum of accessory expenses given to non-last items. ValorDespesasAcessorias
		/// subtracts it from the sale total to give the last item the remainder. Nothing resets it,
		/// so a second Calcular on the same instance starts from the total left by the first.
		/// </summary>
		private decimal ValorTotalDespesasAcessorias = 0;
		/// <summary>
		/// Running sum of NFS-e deductions given to non-last items, used like
		/// ValorTotalDespesasAcessorias to give the last item the remainder. It is never reset
		/// between Calcular calls.
		/// </summary>
		private decimal ValorTotalOutrasDecucoesNFSE = 0;
		/// <summary>
		/// Rejects a null sale, a null client, and null or empty item and product lists. Calcular
		/// later dereferences Empresa, Configuracao, NaturezaOperacao, ContribuicoesRurais and the
		/// rule lists without checks, so callers must fill them too.
		/// </summary>
		public CalculoImposto(Venda venda)
		{
			if (venda == null)
				throw new Exception("Entidade com os dados da venda para ser calculado os impostos não foi informada.");
			if (venda.Cliente == null)
				throw new Exception("Entidade com os dados do cliente não foi informada.");
			if (venda.ItensVenda == null || venda.ItensVenda.Count == 0)
				throw new Exception("Entidade com os dados dos itens para ser calculado os impostos não foi informada.");
			if (venda.Produtos == null || venda.Produtos.Count == 0)
				throw new Exception("Entidade com os dados dos produtos, referênte aos itens da venda não foram informados");

			Venda = venda;
		}
		/// <summary>
		/// Builds one ProdutoImposto per sale item and adds it to the result list before filling
		/// it. The per-item values live in locals declared outside the loop and reset at the top of
		/// each pass. The steps run in a fixed order: deductions, then service taxes, then rule
		/// resolution, IPI, ICMS, IRRF, and finally PIS/COFINS, which reads the fields already set
		/// on the object. The list is then adjusted for retention thresholds and ISSQN rounding.
		/// </summary>
		public List<ProdutoImposto> Calcular()
		{
			Empresa empresa = null;
			Produto produto = null;
			RegraICMS regraICMS = null;
			RegraICMSInterestadual regraICMSInterestadual = null;
			bool ultimoItemLista = false;

			// Rural contributions are copied from the sale for every item unchanged. They are not
			// prorated, so each ProdutoImposto carries the sale-level amounts.
			decimal cdo, fethab, imafir, fundersul, fundens, iagro, fundeinfra;

			decimal icms_precoPauta, valorDespesasAcessorias, valorOutrasDeducoesNFSe,
					ISSQN_aliquota, ISSQN_baseCalculo, ISSQN_valor, ISSQN_valorRetido,
					INSS_baseCalculo, INSS_aliquota, INSS_valor,
					valorIRRFAliquota, valorIRRF, baseCalculoIRRF,
					CSLL_aliquota, CSLL_valorRetido;

			decimal icms_temp_baseCalculoICMS, icms_baseCalculo, icms_aliquota, icms_aliquotaBase, icms_aliquotaInterestadual,
					icms_valor, icms_valorIsento, icms_valorOutrasICMS, icms_valorICMSOperacao, icms_aliquotaICMSDiferido, icms_valorICMSDiferido,
					SN_aliquota, SN_baseCalculo, SN_valor,
					icms_aliquotaInterestadualDifal, icms_temp_baseCalculoST, icms_baseCalculoST, icms_valorST, icms_mva, icms_mvaST, icms_precoPautaST,
					BaseCalculoICMSEfetivo, AliquotaICMSEfetivo, ValorICMSEfetivo,
					baseCalculoICMSFCP, icms_aliquotaICMSFCP, icms_valorICMSFCP, baseCalculoICMSFCPST, icms_aliquotaICMSFCPST, icms_valorICMSFCPST,
					aliquotaInternaUFDestinoRegraICMS, icms_aliquotaBaseCalculo;
			string icms_mensagem, CST, CSOSN, CSTNaturezaOperacao, CSOSNNaturezaOperacao,
					CFOP, cfopInicial, CFOPServicos, temp_CFOP, natureza_IPI, codigoBeneficioFiscal;
			bool calcularValorFCPBaseCheia, cbxGeraIPI, cbxCalcularFCP, incluirIPIBaseCalculoICMS, naoIncluirValorFreteBaseCalculoICMS;
			bool naoIncluirValorFreteBaseIPI = false;
			int regraICMSInformada;
			decimal tempICMSTotalRegrasICMS;
			decimal aliquotaIPI, baseCalculoIPI, valorIPI;
			FormatoCalculoBaseICMSIPI formatoCalculoBaseICMSIPI = FormatoCalculoBaseICMSIPI.Padrao;
			decimal valorICMSModificado;
			bool naoSubtrairICMSProprioDaST, subtrairICMdaSTReduzindoBaseST;
			decimal percentualCargaTributariaMedia;
			CodigoMotivoDesoneracaoICMS motivoDesoneracaoICMS;
			FormatoCalculoIcmsDesonerado formatoCalculoIcmsDesonerado;
			bool desconsideraIcmsDesoneradoTotalNF;
			decimal baseCalculoICMSDesonerado, ValorICMSDesonerado, ValorAbatimentoNaoTributavel,
					DIFAL_valor, valorDifalUFOrigem, valorDifalUFDestino, DIFAL_baseCalculo, DIFAL_percentualAliquotaInternacional, aliquotaInternaUFDestino;
			TipoCalculoDIFAL calcularCalculoDIFAL_InterestadualRegraICMS;
			bool consideraDifal;
			BaseCalculoDIFAL baseCalculoDifalRegraICMS;
			decimal percentualBaseCalculoDifalRegraICMS;
			decimal? quantidadeLiquidaTributavel, valorUnitarioTributavel;
			bool desabilitaNormativaIN97_2021 = false;
			decimal percentualAliquotaICMFederacaoSobreDIFAL, ValorBaseFundoReformaRS, ValorFundoReformaRS, ValorDepositoFundoReformaRS;
			// Cost-based alternatives to the sale value. productCost replaces the item value in
			// the ICMS bases and productCostST replaces it in the IPI base when a rule picks a
			// cost type.
			decimal productCost = 0, productCostST = 0;
			decimal percentualDeducoesProdutos;
			// Declared outside the loop and only ever set to true. Once a service item with a
			// deduction percentage turns it on, later items also pass true to
			// ValorOutrasDeducoesNFSe, with percentualDeducoesProdutos reset to zero.
			bool cbxTemPercentualDeducoesProdutos = false;

			// The company comes from the first item's CodEmpresa. Every item is then taxed as that
			// company, and an unmatched code throws before any item is computed.
			var codEmpresas = Venda.ItensVenda.Select(x => x.CodEmpresa).FirstOrDefault();
			empresa = Venda.Empresa.Where(x => x.Cod == codEmpresas).FirstOrDefault();
			if (empresa == null)
				throw new Exception("Entidade com os dados da empresa não foi informada.");

			// NCM list, or prefixes, checked by VerificaNCMFundoReformaRS to decide which items
			// enter the RS reform fund calculation.
			var ncmsFundoReformaRS = Venda.Configuracao.NCMsFundoReformaRS;

			// Alíquota interna do estado da empresa, utilizada quando a regra de ICMS não informa a alíquota
			decimal temp_icms_aliquotaInterestadual = RetornaICMSAliquotaInternaEmpresaInterestadual(empresa);

			int codigoIPIBC = 0;

			// Set inside the loop but from sale-level data only, so it has the same value for
			// every item. It changes how the ST base is reduced and which ST formula applies.
			bool consumidorFinalContribuinteForaUF = false;

			// A configuration whose enum id is zero is treated as unset and rewritten on the
			// sale's configuration to ReduzirBaseAntesAplicarFormula. The consumer-final ST
			// formula then always has one of its two reduction points.
			if (Evvavex.Util.EnumHelper.RetornaIdDoEnumerado<ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual>(Venda.Configuracao.ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual) == 0)
				Venda.Configuracao.ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual = ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual.ReduzirBaseAntesAplicarFormula;

			List<ProdutoImposto> produtoImpostosRetorno = new List<ProdutoImposto>();
			ProdutoImposto produtoImposto = null;

			#region Calcula Produtos

			// Each pass computes one item independently, except for the expense and deduction
			// accumulators, the Venda mutations and cbxTemPercentualDeducoesProdutos, which carry
			// over between passes.
			foreach (ItemVenda itemVenda in Venda.ItensVenda)
			{
				// Starts from the nature-of-operation percentage. When an ICMS rule matches, the
				// rule replaces it, and it becomes zero when the rule does not enable the fund.
				decimal PercentualFundoReformaRSTemp = Venda.NaturezaOperacao.PercentualFundoReformaRS.GetValueOrDefault();

				// Verifica se o item é o último da lista de itens da venda
				if (Venda.ItensVenda.IndexOf(itemVenda) == Venda.ItensVenda.Count - 1)
					ultimoItemLista = true;

				#region Verifica se o cliente é consumidor final contribuinte interno fora da UF

				// A final consumer that is an ICMS contributor in another state (with no in-person
				// pickup) switches the ST calculation to the gross-up formula.
				if (Venda.Cliente.ConsumidorFinal && Venda.Cliente.ContribuinteICMS == true && DentroUF(empresa) == false)
					consumidorFinalContribuinteForaUF = true;

				#endregion

				#region Reinicia Variáveis

				// Every value below is reset for each item so nothing from a previous item leaks
				// into the next. The declarations outside the loop only give these variables
				// method scope.
				cdo = 0;

				fethab = 0;

				imafir = 0;

				fundersul = 0;

				fundens = 0;

				iagro = 0;

				fundeinfra = 0;

				icms_precoPauta = 0;

				valorDespesasAcessorias = 0;

				valorOutrasDeducoesNFSe = 0;

				ISSQN_aliquota = 0;
				ISSQN_baseCalculo = 0;
				ISSQN_valor = 0;
				ISSQN_valorRetido = 0;

				INSS_baseCalculo = 0;
				INSS_aliquota = 0;
				INSS_valor = 0;

				valorIRRFAliquota = 0;
				valorIRRF = 0;
				baseCalculoIRRF = 0;

				CSLL_aliquota = 0;
				CSLL_valorRetido = 0;

				CST = string.Empty;

				CSOSN = string.Empty;

				icms_temp_baseCalculoICMS = 0;

				icms_baseCalculo = 0;

				icms_aliquota = 0;

				icms_aliquotaBase = 0;

				icms_aliquotaInterestadual = 0;

				icms_valor = 0;

				icms_valorIsento = 0;

				icms_valorOutrasICMS = 0;

				icms_valorICMSOperacao = 0;

				icms_aliquotaICMSDiferido = 0;

				icms_valorICMSDiferido = 0;

				icms_mensagem = string.Empty;

				SN_aliquota = 0;

				SN_baseCalculo = 0;

				SN_valor = 0;

				icms_aliquotaInterestadualDifal = 0;

				icms_temp_baseCalculoST = 0;

				icms_baseCalculoST = 0;

				icms_valorST = 0;

				icms_mva = 0;

				icms_mvaST = 0;

				icms_precoPautaST = 0;

				BaseCalculoICMSEfetivo = 0;

				AliquotaICMSEfetivo = 0;

				ValorICMSEfetivo = 0;

				baseCalculoICMSFCP = 0;
				icms_aliquotaICMSFCP = 0;
				icms_valorICMSFCP = 0;
				baseCalculoICMSFCPST = 0;
				icms_aliquotaICMSFCPST = 0;
				icms_valorICMSFCPST = 0;

				calcularValorFCPBaseCheia = false;

				CFOP = string.Empty;

				cfopInicial = string.Empty;

				CFOPServicos = string.Empty;

				temp_CFOP = string.Empty;

				regraICMSInformada = 0;

				aliquotaInternaUFDestinoRegraICMS = 0;

				cbxGeraIPI = true;

				// IPI starts enabled only for IPI-contributor companies when the nature of
				// operation allows it. A rule may re-enable it later, but the IPI block still
				// requires empresa.ContribuinteIPI.
				if (Venda.NaturezaOperacao.NaoCalculaIPI || !empresa.ContribuinteIPI)
					cbxGeraIPI = false;

				// FCP computation follows the same NaoCalculaIPI switch of the nature of
				// operation, not a setting of its own.
				cbxCalcularFCP = !Venda.NaturezaOperacao.NaoCalculaIPI;

				natureza_IPI = string.Empty;

				incluirIPIBaseCalculoICMS = Venda.NaturezaOperacao.IncluirIPIBaseICMS;

				codigoIPIBC = 0;

				naoIncluirValorFreteBaseCalculoICMS = empresa.NaoIncluirValorFreteBaseICMS;

				naoIncluirValorFreteBaseIPI = false;

				desabilitaNormativaIN97_2021 = false;

				valorICMSModificado = 0;

				formatoCalculoBaseICMSIPI = FormatoCalculoBaseICMSIPI.Padrao;

				naoSubtrairICMSProprioDaST = false;

				subtrairICMdaSTReduzindoBaseST = false;

				percentualCargaTributariaMedia = 0;

				motivoDesoneracaoICMS = CodigoMotivoDesoneracaoICMS.Nenhum;

				formatoCalculoIcmsDesonerado = FormatoCalculoIcmsDesonerado.BaseSimples;

				desconsideraIcmsDesoneradoTotalNF = false;

				baseCalculoICMSDesonerado = 0;

				ValorICMSDesonerado = 0;

				ValorAbatimentoNaoTributavel = 0;

				DIFAL_valor = 0;

				valorDifalUFOrigem = 0;

				valorDifalUFDestino = 0;

				DIFAL_baseCalculo = 0;

				DIFAL_percentualAliquotaInternacional = 0;

				aliquotaInternaUFDestino = 0;

				calcularCalculoDIFAL_InterestadualRegraICMS = TipoCalculoDIFAL.Normal;

				baseCalculoDifalRegraICMS = BaseCalculoDIFAL.BaseICMS;

				percentualAliquotaICMFederacaoSobreDIFAL = 0;

				ValorFundoReformaRS = 0;

				ValorBaseFundoReformaRS = 0;

				ValorDepositoFundoReformaRS = 0;

				productCost = 0;

				productCostST = 0;

				percentualDeducoesProdutos = 0;

				// DIFAL defaults to the nature-of-operation switch. A matching rule replaces it
				// with the inverse of its NaoCalcularDIFAL flag.
				consideraDifal = Venda.NaturezaOperacao.CalcularDiferencialAliquota;

				percentualBaseCalculoDifalRegraICMS = 0;

				#endregion

				#region Calcula ProdutosImpostos

				// Recupera do cadastro de produto que será utilizado nos calculos abaixo
				codigoIPIBC = Venda.NaturezaOperacao.CodigoEnquadramentoIPI;

				// Throws when the item's product is missing from Venda.Produtos, so every later
				// step can use produto without null checks.
				produto = RetornaProduto(itemVenda.CodProduto);

				// For service items, a deduction percentage applies when any product in the sale
				// or the nature of operation has one. The item's own product percentage wins over
				// the nature's, even if the nature's is larger.
				if (itemVenda.Servico && (Venda.Produtos.Any(x => x.PercentualDeducao > 0) || Venda.NaturezaOperacao.PercentualDeducao > 0))
				{
					cbxTemPercentualDeducoesProdutos = true;
					if (produto.PercentualDeducao > 0)
						percentualDeducoesProdutos = produto.PercentualDeducao;
					else
						percentualDeducoesProdutos = Venda.NaturezaOperacao.PercentualDeducao;
				}


				if (codigoIPIBC == 0)
					codigoIPIBC = produto.CodigoEnquadramentoIPI;

				// The default tax-benefit code comes from the first entry for the company's state.
				// RecuperaICMSProduto may replace it with a non-empty code, and a matched rule
				// replaces it unconditionally.
				codigoBeneficioFiscal = Venda.ProdutosBeneficioFiscal.Where(x => x.Estado.Equals(empresa.Estado)).Select(x => x.CodigoBeneficioFiscal).FirstOrDefault();

				cdo = Venda.ContribuicoesRurais.ValorCDO;

				fethab = Venda.ContribuicoesRurais.ValorFETHAB;

				imafir = Venda.ContribuicoesRurais.ValorIMAFIR;

				fundens = Venda.ContribuicoesRurais.ValorFUNDEMS;

				fundersul = Venda.ContribuicoesRurais.ValorFUNDERSUL;

				iagro = Venda.ContribuicoesRurais.ValorIAGRO;

				fundeinfra = Venda.ContribuicoesRurais.ValorFUNDEINFRA;

				// Extra ICMS base when the sale price is below the product's pauta price; it is
				// nonzero only for out-of-state sales (see ValorPauta).
				icms_precoPauta = ValorPauta(empresa, produto.PrecoPauta, itemVenda.ValorUnitario, itemVenda.QuantidadeLiquida);
				// Expenses and deductions must be prorated before ISSQN, INSS and CSLL, because
				// those take the item's deduction share. The proration relies on ultimoItemLista
				// being set first.
				valorDespesasAcessorias = ValorDespesasAcessorias(ultimoItemLista, itemVenda.ValorTotal);
				valorOutrasDeducoesNFSe = ValorOutrasDeducoesNFSe(ultimoItemLista, itemVenda.ValorTotal, cbxTemPercentualDeducoesProdutos, percentualDeducoesProdutos);

				CalcularISSQN(empresa, itemVenda, produto, valorOutrasDeducoesNFSe, out ISSQN_aliquota, out ISSQN_baseCalculo, out ISSQN_valor, out ISSQN_valorRetido);

				CalcularINSS(empresa, itemVenda, produto, valorOutrasDeducoesNFSe, out INSS_baseCalculo, out INSS_aliquota, out INSS_valor);

				CalcularCSLL(empresa, itemVenda, produto, valorOutrasDeducoesNFSe, out CSLL_aliquota, out CSLL_valorRetido);

				// Converts quantity and unit value to the tax unit. Both stay null when the
				// product has no conversion factor.
				CalcularUnidadeTributavel(itemVenda, produto, out quantidadeLiquidaTributavel, out valorUnitarioTributavel);

				// CFOP and CFOPServicos start equal. CFOP is what the item finally carries.
				// CFOPServicos is the key used to match ICMS and PIS/COFINS rules and is switched
				// to the ST CFOP for ST CSTs.
				if (itemVenda.Servico)
					CFOP = CFOPServicos = RetornaCodigoFiscalNaturezaOperacao(empresa, TipoCFOP.Servicos);
				else
					CFOP = CFOPServicos = RetornaCodigoFiscalNaturezaOperacao(empresa, TipoCFOP.Normal);

				RecuperaCSTCSOSNNaturezaOperacao(empresa, out CSTNaturezaOperacao, out CSOSNNaturezaOperacao);

				// Never null: an empty RegraICMSInterestadual is used when no rule exists, so
				// later reads of its rates and region need no checks.
				regraICMSInterestadual = RetornaICMSProdutoInterestadual(empresa);

				// Loads CST, CSOSN, base percentages, rates, MVA, message, deferral and FCP from
				// the product's ICMS table. For out-of-state sales the rate comes from the
				// interstate rule instead.
				RecuperaICMSProduto(empresa, produto, regraICMSInterestadual, out CST, out CSOSN, out cfopInicial,
					out icms_baseCalculo, out icms_aliquotaBase, out icms_aliquotaInterestadual,
					out icms_mensagem, out icms_baseCalculoST, out icms_mva, out icms_aliquotaICMSDiferido, out icms_aliquotaICMSFCP, ref codigoBeneficioFiscal);

				// icms_aliquotaBase keeps the product-level rate so the effective-ICMS block can
				// fall back to it after a rule or CST branch has changed icms_aliquota.
				icms_aliquota = icms_aliquotaBase;

				// Se o CST do produto for 10, 30 ou 60 utiliza o CFOP de substituição tributária da natureza de operação
				if ((CST.Equals("10") || CST.Equals("30") || CST.Equals("60")) && !itemVenda.Servico)
					CFOPServicos = RetornaCodigoFiscalNaturezaOperacao(empresa, TipoCFOP.SubstituicaoTributaria);

				// Picks the single most specific ICMS rule for this item, or returns null.
				// Everything inside the following block overrides the product and nature defaults.
				regraICMS = RetornaRegraICMS(empresa, itemVenda, produto, regraICMSInterestadual, CFOPServicos);

				if (regraICMS != null)
				{
					// A nonzero code marks that a rule was applied. It blocks the
					// nature-of-operation CST override below and is echoed in error messages and
					// on the result.
					regraICMSInformada = regraICMS.Cod;

					CST = regraICMS.CST;

					CSOSN = regraICMS.CSOSN;

					icms_aliquotaICMSDiferido = regraICMS.AliquotaICMDiferido;

					icms_baseCalculo = regraICMS.PercentualBaseCalculoICMS;

					icms_baseCalculoST = regraICMS.PercentualBaseCalculoICMSST;

					// A rule's own positive rate wins unless it asks for the interstate rate.
					// Asking for it in-state with a zero rate uses the company state's internal
					// rate. Example: BuscaAliquotaInterestadualUF true, in-state, rule rate 0,
					// internal rate 17 gives icms_aliquota 17. In any other combination the
					// product rate stays.
					if (regraICMS.BuscaAliquotaInterestadualUF == false && regraICMS.AliquotaICMS > 0)
						icms_aliquota = regraICMS.AliquotaICMS;
					else if (regraICMS.BuscaAliquotaInterestadualUF == true && DentroUF(empresa) == true && regraICMS.AliquotaICMS == 0)
						icms_aliquota = temp_icms_aliquotaInterestadual;

					// NaoConsiderarMVAST clears MVA outright. Otherwise only a positive rule MVA
					// replaces the product MVA.
					if (regraICMS.NaoConsiderarMVAST)
						icms_mva = 0;
					else if (regraICMS.MVA > 0)
						icms_mva = regraICMS.MVA;

					// A positive destination internal rate from the rule feeds both the ST rate
					// (icms_aliquotaInterestadualDifal) and the DIFAL internal rate. Later steps
					// fall back to the interstate rule only when it is zero.
					if (regraICMS.AliquotaInternaUFDestino > 0)
					{
						icms_aliquotaInterestadualDifal = regraICMS.AliquotaInternaUFDestino;
						aliquotaInternaUFDestinoRegraICMS = regraICMS.AliquotaInternaUFDestino;
					}

					// Appends the rule message once, separated by a space. Example: product
					// message "A" and rule message "B" give "A B", while a rule message already
					// contained in the text is not repeated.
					if (icms_mensagem.Contains(regraICMS.MensagemICMS) == false)
						icms_mensagem = icms_mensagem + (string.IsNullOrEmpty(icms_mensagem) ? "" : " ") + regraICMS.MensagemICMS;

					natureza_IPI = regraICMS.CSTIPI;

					// The rule's NaoCalcularIPI replaces the nature-of-operation decision in both
					// directions.
					cbxGeraIPI = !regraICMS.NaoCalcularIPI;

					incluirIPIBaseCalculoICMS = regraICMS.IncluirIPIBaseICMS;

					naoIncluirValorFreteBaseCalculoICMS = regraICMS.NaoIncluirFreteBaseICMS;

					naoIncluirValorFreteBaseIPI = regraICMS.NaoIncluirValorFreteBaseIPI;

					naoSubtrairICMSProprioDaST = regraICMS.NaoSubtrairICMSProprioDaST;

					subtrairICMdaSTReduzindoBaseST = regraICMS.SubtrairICMdaSTReduzindoBaseST;

					// A non-empty CFOPDestino from the rule becomes the item's CFOP at the end,
					// overriding every CFOP chosen by the CST branches.
					temp_CFOP = regraICMS.CFOPDestino;

					percentualCargaTributariaMedia = regraICMS.PercentualCargaTributariaMedia;

					codigoBeneficioFiscal = regraICMS.CodigoBeneficioFiscal;

					motivoDesoneracaoICMS = regraICMS.CodigoMotivoDesoneracaoICMS;

					desconsideraIcmsDesoneradoTotalNF = regraICMS.DesconsiderarIcmsDesoneradoTotalNF;

					icms_aliquotaICMSFCP = regraICMS.AliquotaICMSFCP;

					calcularValorFCPBaseCheia = regraICMS.CalcularValorFCPBaseCheia;

					#region DIFAL

					calcularCalculoDIFAL_InterestadualRegraICMS = regraICMS.TipoCalculoDIFAL;

					baseCalculoDifalRegraICMS = regraICMS.TipoBaseCalculoDIFAL;

					consideraDifal = !regraICMS.NaoCalcularDIFAL;

					percentualBaseCalculoDifalRegraICMS = regraICMS.BaseCalculoDIFAL;

					#endregion

					#region Fundo Reforma RS

					// The ICMS/IPI base format is taken from the rule only when IPI enters the
					// ICMS base and the company is in RS. Otherwise it stays Padrao, and
					// CalcularMontanteICMS_IN97 is never used.
					if (incluirIPIBaseCalculoICMS && empresa.Estado.Equals("RS"))
					{
						formatoCalculoBaseICMSIPI = regraICMS.FormatoCalculoBaseICMSIPI;
					}

					// This flag is reset per item, so a value taken from one item's rule does not
					// carry into later items that have no rule.
					desabilitaNormativaIN97_2021 = regraICMS.NaoAplicarCalculoSTNormativa39;

					// A positive classification code on the rule overrides the nature and product
					// codes chosen earlier.
					codigoIPIBC = regraICMS.CodigoEnquadramentoIPI > 0 ? regraICMS.CodigoEnquadramentoIPI : codigoIPIBC;

					// With a rule present, the reform-fund percentage comes only from the rule:
					// its percentage when enabled, otherwise zero, even if the nature of operation
					// had one.
					if (regraICMS.CalcularFundoReformaRS == true)
					{
						PercentualFundoReformaRSTemp = regraICMS.PercentualFundoReformaRS.GetValueOrDefault();
					}
					else
					{
						PercentualFundoReformaRSTemp = 0;
					}

					#endregion

					#region Formato cálculo ICMS desonerado

					// An unset calculation format is treated as BaseSimples, so the exempted-ICMS
					// switch always has a concrete format.
					if (regraICMS.FormatoCalculoIcmsDesonerado == FormatoCalculoIcmsDesonerado.NaoInformado_AssumeRegraFormato1)
					{
						formatoCalculoIcmsDesonerado = FormatoCalculoIcmsDesonerado.BaseSimples;
					}
					else
					{
						formatoCalculoIcmsDesonerado = regraICMS.FormatoCalculoIcmsDesonerado;
					}

					#endregion
				}

				// Sem regra de ICMS informada, utiliza o CST/CSOSN da natureza de operação quando preenchido
				if (empresa.OptantePeloSimples == false && string.IsNullOrEmpty(CSTNaturezaOperacao) == false && (regraICMSInformada == 0 || Venda.Sistema == Sistema._1Clic))
				{
					CST = CSTNaturezaOperacao;

					if (CST.Equals("51"))
					{
						icms_aliquota = 0;
						icms_baseCalculo = 0;
					}

					icms_mensagem = Venda.NaturezaOperacao.MensagemFiscal;
				}
				else if (empresa.OptantePeloSimples == true && string.IsNullOrWhiteSpace(CSOSNNaturezaOperacao) == false && (regraICMSInformada == 0 || Venda.Sistema == Sistema._1Clic))
				{
					CST = CSTNaturezaOperacao;
					CSOSN = CSOSNNaturezaOperacao;
					icms_mensagem = Venda.NaturezaOperacao.MensagemFiscal;
				}

				// IPI CST precedence: rule, then nature of operation, then the product's exit or
				// entry CST depending on the operation type.
				if (string.IsNullOrEmpty(natureza_IPI))
				{
					natureza_IPI = Venda.NaturezaOperacao.CSTIPI;

					if (string.IsNullOrEmpty(natureza_IPI))
					{
						if (Venda.NaturezaOperacao.Tipo == TipoNaturezaOperacao.Saida)
							natureza_IPI = produto.CSTIPISaida;
						else
							natureza_IPI = produto.CSTIPIEntrada;
					}

				}

				// Recupera Custo do Produto
				var produtoCusto = produto.ProdutoCusto.Where(x => x.CodEmpresa == empresa.Cod || x.CodEmpresa == 0).OrderByDescending(x => x.CodEmpresa).FirstOrDefault();

				// When a rule chooses a cost type, productCost becomes quantity times that cost. A
				// missing cost row counts as zero cost, and a zero productCost leaves the sale
				// value in the ICMS base.
				if (regraICMS != null && regraICMS.TipoCustoBaseCalculoICMS.HasValue)
				{
					switch (regraICMS.TipoCustoBaseCalculoICMS)
					{
						case TipoCustoBaseCalculoICMSIPI.Custo:
							productCost = itemVenda.QuantidadeLiquida * (produtoCusto != null ? produtoCusto.Custo : 0);
							break;
						case TipoCustoBaseCalculoICMSIPI.CustoMedio:
							productCost = itemVenda.QuantidadeLiquida * (produtoCusto != null ? produtoCusto.CustoMedio : 0);
							break;
						case TipoCustoBaseCalculoICMSIPI.CustoReposicao:
							productCost = itemVenda.QuantidadeLiquida * itemVenda.CustoReposicao;
							break;
						default:
							break;
					}
				}

				// TipoCustoBaseCalculoIPI fills productCostST, which replaces the item net value
				// in the IPI base (plus freight) when positive.
				if (regraICMS != null && regraICMS.TipoCustoBaseCalculoIPI.HasValue)
				{
					switch (regraICMS.TipoCustoBaseCalculoIPI)
					{
						case TipoCustoBaseCalculoICMSIPI.Custo:
							productCostST = itemVenda.QuantidadeLiquida * (produtoCusto != null ? produtoCusto.Custo : 0);
							break;
						case TipoCustoBaseCalculoICMSIPI.CustoMedio:
							productCostST = itemVenda.QuantidadeLiquida * (produtoCusto != null ? produtoCusto.CustoMedio : 0);
							break;
						case TipoCustoBaseCalculoICMSIPI.CustoReposicao:
							productCostST = itemVenda.QuantidadeLiquida * itemVenda.CustoReposicao;
							break;
						default:
							break;
					}
				}

				#region IPI

				// Example: net value 1000, IPI rate 10 gives base 1000 and IPI 100. Under the IN97
				// format the base grows by CalcularMontanteICMS_IN97, and the same
				// valorICMSModificado is later added to every ICMS base.
				if (cbxGeraIPI == true && empresa.ContribuinteIPI == true)
				{
					baseCalculoIPI = Evvavex.Util.ConversorHelper.Round((productCostST > 0 ? productCostST + itemVenda.ValorFrete : itemVenda.ValorTotalLiquido), 2);

					// Freight is removed after rounding, whichever of cost or net value formed the
					// base, so the net value is assumed to include freight.
					if (naoIncluirValorFreteBaseIPI == true)
						baseCalculoIPI -= itemVenda.ValorFrete;

					aliquotaIPI = produto.AliquotaIPI;

					if (formatoCalculoBaseICMSIPI == FormatoCalculoBaseICMSIPI.InstrucaoNormativa97_2021_RS)
					{
						valorICMSModificado = CalcularMontanteICMS_IN97(icms_aliquota, aliquotaIPI, baseCalculoIPI);

						baseCalculoIPI += valorICMSModificado;
					}

					valorIPI = Evvavex.Util.ConversorHelper.Round(baseCalculoIPI * aliquotaIPI / 100, 2);

					// IPI is computed before this check, so a missing IPI CST aborts the whole
					// calculation. The message embeds an HTML link built from the product code.
					if (string.IsNullOrWhiteSpace(natureza_IPI))
						throw new Exception(string.Format("Erro: Produto {0} não possui CST do IPI informado!", string.Format("<a href='CD_Produtos.aspx?Cod={0}' target='_blank'>{1}</a>", produto.Cod, produto.Cod)));

				}
				else
				{
					aliquotaIPI = 0;

					baseCalculoIPI = 0;

					valorIPI = 0;
				}



				#endregion



				// Holds the ICMS base before the base-percentage reduction, used as the FCP base
				// when CalcularValorFCPBaseCheia is set. It stays zero for CSTs that compute no
				// own ICMS.
				tempICMSTotalRegrasICMS = 0;

				if (itemVenda.Servico == false)
				{

					// Saves the rate before CST branches zero it, so the exempted-ICMS amount can
					// still be valued at the rate that would have applied.
					icms_aliquotaBaseCalculo = icms_aliquota;

					// Example: value 1000, freight 100, IPI 50 included, base percentage 80, rate
					// 18. The full base is 1150, the reduced base 920 and the ICMS 165.60. With a
					// ValorTotalLiquido of 1100, the exempt amount is 180.
					if (CST.Equals("00") || CST.Equals("20"))
					{
						icms_temp_baseCalculoICMS = (productCost > 0 ? productCost : itemVenda.ValorTotal_Desconto_Acrecimo) + icms_precoPauta + valorICMSModificado;

						if (incluirIPIBaseCalculoICMS == true)
							icms_temp_baseCalculoICMS += valorIPI;

						if (naoIncluirValorFreteBaseCalculoICMS == false)
							icms_temp_baseCalculoICMS += itemVenda.ValorFrete;


						tempICMSTotalRegrasICMS = icms_temp_baseCalculoICMS;

						icms_temp_baseCalculoICMS = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoICMS * icms_baseCalculo / 100, 2);

						icms_valor = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoICMS * icms_aliquota / 100, 2);

						// The exempt amount is the net item value minus the taxed base. It can go
						// negative when IPI or pauta raise the base, and it is clamped to zero
						// after the CST branches.
						icms_valorIsento = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotalLiquido, 2) - icms_temp_baseCalculoICMS;

						icms_valorOutrasICMS = 0;

						icms_temp_baseCalculoST = 0;

						icms_aliquotaInterestadualDifal = 0;

						// For CST 20 the exempted base is the part left out by the reduction.
						// Example: 1000 minus a reduced base of 800 gives 200, measured on the
						// value without freight when freight stays out of the ICMS base.
						if (CST.Equals("20"))
						{
							if (naoIncluirValorFreteBaseCalculoICMS == true)
								baseCalculoICMSDesonerado = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotal_Desconto_Acrecimo - icms_temp_baseCalculoICMS, 2);
							else
								baseCalculoICMSDesonerado = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotalLiquido - icms_temp_baseCalculoICMS, 2);
						}
					}
					else if (CST.Equals("10") || CST.Equals("30") || CST.Equals("70"))
					{
						icms_temp_baseCalculoICMS = (productCost > 0 ? productCost : itemVenda.ValorTotal_Desconto_Acrecimo) + icms_precoPauta + valorICMSModificado;

						if (incluirIPIBaseCalculoICMS == true)
							icms_temp_baseCalculoICMS += valorIPI;

						if (naoIncluirValorFreteBaseCalculoICMS == false)
							icms_temp_baseCalculoICMS += itemVenda.ValorFrete;

						tempICMSTotalRegrasICMS = icms_temp_baseCalculoICMS;

						icms_temp_baseCalculoICMS = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoICMS * icms_baseCalculo / 100, 2);

						icms_valor = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoICMS * icms_aliquota / 100, 2);

						// ST is computed for agreement states, out-of-state sales or the _1Clic
						// Sistema value. An in-state sale without an agreement gets own ICMS only,
						// with a zero ST base.
						if (regraICMSInterestadual.ConveniadoSubstituicaoTributaria == true || DentroUF(empresa) == false || Venda.Sistema == Sistema._1Clic)
						{
							if (string.IsNullOrEmpty(temp_CFOP))
								CFOP = RetornaCodigoFiscalNaturezaOperacao(empresa, TipoCFOP.SubstituicaoTributaria);

							// Destination rate precedence: the rule's destination rate, then the
							// interstate rule's internal rate. In-state it falls back to the own
							// rate, and out of state a missing rate throws.
							if (icms_aliquotaInterestadualDifal == 0)
								icms_aliquotaInterestadualDifal = regraICMSInterestadual.AliquotaICMSInterna;

							if (DentroUF(empresa) == false)
							{
								if (icms_aliquotaInterestadualDifal == 0)
									throw new Exception("Aliquota interna do estado de destino (" + Venda.Cliente.Estado + " ) não informada.");
							}
							else
							{
								if (icms_aliquotaInterestadualDifal == 0)
									icms_aliquotaInterestadualDifal = icms_aliquota;
							}

							// TipoReducaoBaseCalculoST chooses whether the ST percentage cuts the
							// base before or after IPI and freight are added. Example: 1000, IPI
							// 100, freight 50, 80 percent gives 950 when cut before and 920 when
							// cut after. Neither applies for an out-of-state contributor final
							// consumer, whose reduction happens in the gross-up formula.
							if (icms_baseCalculoST > 0)
							{
								icms_temp_baseCalculoST = (productCost > 0 ? productCost : itemVenda.ValorTotal_Desconto_Acrecimo) + icms_precoPauta + valorICMSModificado;

								if (Venda.Configuracao.TipoReducaoBaseCalculoST && consumidorFinalContribuinteForaUF == false)
									icms_temp_baseCalculoST = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoST * icms_baseCalculoST / 100, 2);

								icms_temp_baseCalculoST += valorIPI;

								if (naoIncluirValorFreteBaseCalculoICMS == false)
									icms_temp_baseCalculoST += itemVenda.ValorFrete;

								if (Venda.Configuracao.TipoReducaoBaseCalculoST == false && consumidorFinalContribuinteForaUF == false)
									icms_temp_baseCalculoST = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoST * icms_baseCalculoST / 100, 2);
							}
							else
							{
								// Without an ST base percentage, the ST base starts from the
								// reduced own base. IPI is added only if it was not already in it,
								// and the percentage is recorded as 100 for the later formulas.
								icms_temp_baseCalculoST = icms_temp_baseCalculoICMS;

								if (incluirIPIBaseCalculoICMS == false)
									icms_temp_baseCalculoST += valorIPI;

								icms_baseCalculoST = 100;
							}

							// MVA is applied after all base adjustments. Example: base 1150 and
							// MVA 40 give 1610. At a destination rate of 18 the ST is 289.80, and
							// subtracting own ICMS of 207 leaves 82.80.
							icms_temp_baseCalculoST += Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoST * icms_mva / 100, 2);

							// A destination-state pauta price can replace the MVA-based ST base.
							// The item then reports the pauta price and no MVA.
							if (produto.PrecoPautaUFDestino != null)
							{
								// In this mode the ST base is always quantity times the pauta
								// price, with no comparison against the MVA base.
								if (produto.PrecoPautaUFDestino.ModalidadeCalculo == ModalidadeCalculoPrecoPauta.Prevalece_Maior_Valor)
								{
									icms_temp_baseCalculoST = Evvavex.Util.ConversorHelper.Round(itemVenda.QuantidadeLiquida * produto.PrecoPautaUFDestino.Preco, 2);

									icms_precoPautaST = produto.PrecoPautaUFDestino.Preco;

									icms_mva = 0;
								}
								else
								{
									// In the other mode, pauta applies only when the unit price,
									// plus per-unit freight and IPI when configured, is below
									// pauta times its percentage. Example: price 10, per-unit
									// extras 0.50, pauta 12 at 90 percent (10.80): 10.50 is lower,
									// so the base becomes quantity times 12.
									decimal valorDespesasExpLeisRE = 0;
									if (produto.PrecoPautaUFDestino.SomarDespesasValorVenda && itemVenda.QuantidadeLiquida > 0)
									{
										valorDespesasExpLeisRE += Evvavex.Util.ConversorHelper.Round((itemVenda.ValorFrete / itemVenda.QuantidadeLiquida), 2);
										valorDespesasExpLeisRE += Evvavex.Util.ConversorHelper.Round((valorIPI / itemVenda.QuantidadeLiquida), 2);
									}

									decimal precoPautaUFDestino = Evvavex.Util.ConversorHelper.Round(produto.PrecoPautaUFDestino.Preco * produto.PrecoPautaUFDestino.Percentual / 100, 2);

									if ((itemVenda.ValorUnitario + valorDespesasExpLeisRE) < precoPautaUFDestino)
									{
										icms_temp_baseCalculoST = Evvavex.Util.ConversorHelper.Round(itemVenda.QuantidadeLiquida * produto.PrecoPautaUFDestino.Preco, 2);
										icms_precoPautaST = produto.PrecoPautaUFDestino.Preco;
										icms_mva = 0;
									}
								}
							}

							// Average tax burden mode: ST is the base times the burden percentage,
							// with no own ICMS deducted. The ST base is then back-calculated.
							// Example: base 1000 at 5 gives ST 50. With own ICMS 120 and rate 18,
							// the base becomes 170 / 18 × 100 = 944.44.
							if (percentualCargaTributariaMedia > 0)
							{
								icms_valorST = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoST * (percentualCargaTributariaMedia / 100), 2);

								icms_temp_baseCalculoST = Evvavex.Util.ConversorHelper.Round((icms_valor + icms_valorST) / icms_aliquotaInterestadualDifal * 100, 2);
							}
							else
							{
								// Gross-up for an out-of-state contributor final consumer, unless
								// the rule disables it. Example: base 1400, own ICMS 120, rate 18
								// gives 1280 / 0.82 = 1560.98 and ST 280.98 before the own-ICMS
								// deduction. The configured setting decides whether the ST
								// percentage is applied before or after the division.
								if (consumidorFinalContribuinteForaUF == true && desabilitaNormativaIN97_2021 == false)
								{
									if (Venda.Configuracao.ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual == ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual.ReduzirBaseAntesAplicarFormula)
										icms_temp_baseCalculoST = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoST * icms_baseCalculoST / 100, 2);

									icms_temp_baseCalculoST = (icms_temp_baseCalculoST - icms_valor) / (1 - icms_aliquotaInterestadualDifal / 100);

									if (Venda.Configuracao.ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual == ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual.ReduzirBaseDepoisAplicarFormula)
										icms_temp_baseCalculoST = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoST * icms_baseCalculoST / 100, 2);

									icms_valorST = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoST * icms_aliquotaInterestadualDifal / 100, 2);
								}
								else
								{
									icms_valorST = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoST * icms_aliquotaInterestadualDifal / 100, 2);
								}

								// Own ICMS is normally deducted from ST. The alternative deducts
								// it as recalculated on the reduced ST base. Example: own base
								// 1000, ST percentage 80, rate 12 deducts 96 instead of 120.
								if (naoSubtrairICMSProprioDaST == false)
								{
									if (subtrairICMdaSTReduzindoBaseST)
										icms_valorST -= Evvavex.Util.ConversorHelper.Round((icms_temp_baseCalculoICMS * icms_baseCalculoST / 100 * icms_aliquota / 100), 2);
									else
										icms_valorST -= icms_valor;
								}

								// The reported MVA is set only on this path. Pauta and burden
								// cases report zero, and pauta may already have cleared icms_mva.
								icms_mvaST = icms_mva;
							}
						}

						// CST 30 keeps the ST computed with own ICMS as its deduction but reports
						// no own ICMS, base or rate.
						if (CST.Equals("30"))
						{
							icms_temp_baseCalculoICMS = 0;

							icms_aliquota = 0;

							icms_valor = 0;
						}

						// For CST 30 and 70, the exempted base is the value not taxed as own ICMS.
						// With CST 30 that is the whole value, because the own base was zeroed
						// just above.
						if (CST.Equals("30") || CST.Equals("70"))
						{
							if (naoIncluirValorFreteBaseCalculoICMS == true)
								baseCalculoICMSDesonerado = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotal_Desconto_Acrecimo - icms_temp_baseCalculoICMS, 2);
							else
								baseCalculoICMSDesonerado = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotalLiquido - icms_temp_baseCalculoICMS, 2);
						}

						// ST is reported under "other" values so the item's ICMS buckets account
						// for it.
						icms_valorOutrasICMS += icms_valorST;

						icms_valorIsento = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotalLiquido, 2) - icms_temp_baseCalculoICMS;

						// The FCP-ST rate comes from the longest matching NCM prefix, from 8
						// digits down to 2, among configurations for ICMS_ICMSST. An empty NCM
						// throws because the lookup needs one.
						if (cbxCalcularFCP == true && Venda.ConfiguracaoFCP != null && Venda.ConfiguracaoFCP.Count > 0)
						{
							if (string.IsNullOrEmpty(produto.NCM))
								throw new Exception(string.Format("NCM não informado no produto {0}", produto.Cod));

							for (int iNCM = 0; iNCM <= 6; iNCM++)
							{
								if (produto.NCM.Length >= (8 - iNCM))
								{
									var configuracaoFCP = Venda.ConfiguracaoFCP.Where(x => x.NCM.Equals(produto.NCM.Substring(0, 8 - iNCM)) && x.FinalidadeTributacao == FinalidadeTributacaoFCP.ICMS_ICMSST).FirstOrDefault();
									if (configuracaoFCP != null)
									{
										icms_aliquotaICMSFCPST = configuracaoFCP.Aliquota;
										break;
									}
								}
							}

							if (icms_aliquotaICMSFCPST > 0)
							{
								// In-state, the same rate also drives own FCP, and FCP-ST is net
								// of it. Example: ST base 1400 and own base 1000 at 2 percent give
								// 28 - 20 = 8. Out of state, only FCP-ST is computed, with nothing
								// deducted.
								if (DentroUF(empresa))
								{
									icms_aliquotaICMSFCP = icms_aliquotaICMSFCPST;
									if (calcularValorFCPBaseCheia)
									{
										baseCalculoICMSFCP = tempICMSTotalRegrasICMS;
									}
									else
									{
										baseCalculoICMSFCP = icms_temp_baseCalculoICMS;
									}
									icms_valorICMSFCP = Evvavex.Util.ConversorHelper.Round(baseCalculoICMSFCP * icms_aliquotaICMSFCP / 100, 2);

									baseCalculoICMSFCPST = icms_temp_baseCalculoST;
									icms_valorICMSFCPST = Evvavex.Util.ConversorHelper.Round(baseCalculoICMSFCPST * icms_aliquotaICMSFCPST / 100, 2);

									icms_valorICMSFCPST -= icms_valorICMSFCP;
								}
								else
								{
									baseCalculoICMSFCPST = icms_temp_baseCalculoST;
									icms_valorICMSFCPST = Evvavex.Util.ConversorHelper.Round(baseCalculoICMSFCPST * icms_aliquotaICMSFCPST / 100, 2);
								}
							}
						}

					}
					else if (CST.Equals("40") || CST.Equals("41") || CST.Equals("50"))
					{
						icms_temp_baseCalculoICMS = 0;

						icms_aliquota = 0;

						icms_valor = 0;

						icms_temp_baseCalculoST = 0;

						icms_aliquotaInterestadualDifal = 0;

						if (CST.Equals("50"))
						{
							icms_valorIsento = 0;

							icms_valorOutrasICMS = itemVenda.ValorTotalLiquido + valorIPI;
						}
						else
						{
							icms_valorIsento = itemVenda.ValorTotalLiquido;

							icms_valorOutrasICMS = 0;
						}

						if (naoIncluirValorFreteBaseCalculoICMS == true)
							baseCalculoICMSDesonerado = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotal_Desconto_Acrecimo - icms_temp_baseCalculoICMS, 2);
						else
							baseCalculoICMSDesonerado = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotalLiquido - icms_temp_baseCalculoICMS, 2);
					}
					else if (CST.Equals("51"))
					{
						if (icms_baseCalculo > 0 && icms_aliquota > 0)
						{
							icms_temp_baseCalculoICMS = (productCost > 0 ? productCost : itemVenda.ValorTotal_Desconto_Acrecimo) + icms_precoPauta + valorICMSModificado;

							if (incluirIPIBaseCalculoICMS == true)
								icms_temp_baseCalculoICMS += valorIPI;

							if (naoIncluirValorFreteBaseCalculoICMS == false)
								icms_temp_baseCalculoICMS += itemVenda.ValorFrete;

							tempICMSTotalRegrasICMS = icms_temp_baseCalculoICMS;

							icms_temp_baseCalculoICMS = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoICMS * icms_baseCalculo / 100, 2);

							icms_valorICMSOperacao = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoICMS * icms_aliquota / 100, 2);

							if (icms_aliquotaICMSDiferido > 0)
								icms_valorICMSDiferido = Evvavex.Util.ConversorHelper.Round(icms_valorICMSOperacao * icms_aliquotaICMSDiferido / 100, 2);

							icms_valor = Evvavex.Util.ConversorHelper.Round(icms_valorICMSOperacao - icms_valorICMSDiferido, 2);

							icms_valorIsento = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotalLiquido, 2) - icms_temp_baseCalculoICMS;
							icms_valorOutrasICMS = 0;
							icms_temp_baseCalculoST = 0;
							icms_aliquotaInterestadualDifal = 0;
						}
						else
						{
							icms_temp_baseCalculoICMS = 0;
							icms_aliquota = 0;
							icms_valor = 0;
							icms_valorIsento = 0;
							icms_valorOutrasICMS = itemVenda.ValorTotalLiquido + valorIPI;
							icms_temp_baseCalculoST = 0;
							icms_aliquotaInterestadualDifal = 0;
						}
					}
					else if (CST.Equals("60"))
					{
						if (string.IsNullOrEmpty(temp_CFOP))
							CFOP = RetornaCodigoFiscalNaturezaOperacao(empresa, TipoCFOP.SubstituicaoTributaria);

						icms_temp_baseCalculoICMS = 0;

						icms_aliquota = 0;

						icms_valor = 0;

						icms_valorIsento = 0;

						icms_valorOutrasICMS = itemVenda.ValorTotalLiquido + valorIPI;

						icms_temp_baseCalculoST = 0;

						icms_aliquotaInterestadualDifal = 0;
					}
					else if (CST.Equals("90"))
					{
						if (icms_baseCalculo > 0 && string.IsNullOrEmpty(CSTNaturezaOperacao))
						{
							icms_temp_baseCalculoICMS = (productCost > 0 ? productCost : itemVenda.ValorTotal_Desconto_Acrecimo) + icms_precoPauta + valorICMSModificado;

							if (incluirIPIBaseCalculoICMS == true)
								icms_temp_baseCalculoICMS += valorIPI;

							if (naoIncluirValorFreteBaseCalculoICMS == false)
								icms_temp_baseCalculoICMS += itemVenda.ValorFrete;

							tempICMSTotalRegrasICMS = icms_temp_baseCalculoICMS;

							icms_temp_baseCalculoICMS = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoICMS * icms_baseCalculo / 100, 2);

							icms_valor = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoICMS * icms_aliquota / 100, 2);
						}
						else
						{
							icms_temp_baseCalculoICMS = 0;

							icms_aliquota = 0;

							icms_valor = 0;

							icms_valorIsento = 0;

							icms_valorOutrasICMS = itemVenda.ValorTotalLiquido + valorIPI;
						}

						// ST for CST 90 needs a positive MVA and no nature-of-operation CST. It
						// follows the 10/30/70 steps without the pauta, burden and gross-up
						// variants.
						if (icms_mva > 0 && string.IsNullOrEmpty(CSTNaturezaOperacao))
						{
							if (string.IsNullOrEmpty(temp_CFOP))
								CFOP = RetornaCodigoFiscalNaturezaOperacao(empresa, TipoCFOP.SubstituicaoTributaria);

							if (icms_aliquotaInterestadualDifal == 0)
								icms_aliquotaInterestadualDifal = regraICMSInterestadual.AliquotaICMSInterna;

							if (DentroUF(empresa) == false)
							{
								if (icms_aliquotaInterestadualDifal == 0)
									throw new Exception("Aliquota interna do estado de destino (" + Venda.Cliente.Estado + " ) não informada.");
							}
							else
							{
								if (icms_aliquotaInterestadualDifal == 0)
									icms_aliquotaInterestadualDifal = icms_aliquota;
							}

							icms_temp_baseCalculoST = (productCost > 0 ? productCost : itemVenda.ValorTotal_Desconto_Acrecimo) + icms_precoPauta + valorICMSModificado;

							if (Venda.Configuracao.TipoReducaoBaseCalculoST == true)
								icms_temp_baseCalculoST = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoST * icms_baseCalculoST / 100, 2);

							icms_temp_baseCalculoST += valorIPI;

							if (naoIncluirValorFreteBaseCalculoICMS == false)
								icms_temp_baseCalculoST += itemVenda.ValorFrete;

							if (Venda.Configuracao.TipoReducaoBaseCalculoST == false)
								icms_temp_baseCalculoST = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoST * icms_baseCalculoST / 100, 2);

							// For one portal client code, out-of-state sales to Simples Nacional
							// clients get the ST percentage applied a second time. An 80 percent
							// rule then keeps 64 percent of the pre-MVA base.
							if (Venda.CodigoClientePortal == 736 && !DentroUF(empresa))
							{
								// Caso for uma venda interestadual, reduz a base de cálculo da ST nas situações onde o cliente for Simples
								if (Venda.Cliente.Regime == RegimeCliente.SimplesNacional)
									icms_temp_baseCalculoST = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoST * icms_baseCalculoST / 100, 2);
							}

							icms_temp_baseCalculoST += Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoST * icms_mva / 100, 2);

							icms_valorST = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoST * icms_aliquotaInterestadualDifal / 100, 2);

							if (naoSubtrairICMSProprioDaST == false)
							{
								if (subtrairICMdaSTReduzindoBaseST)
									icms_valorST -= Evvavex.Util.ConversorHelper.Round((icms_temp_baseCalculoICMS * icms_baseCalculoST / 100 * icms_aliquota / 100), 2);
								else
									icms_valorST -= icms_valor;
							}

							icms_mvaST = icms_mva;
						}

						icms_valorOutrasICMS += icms_valorST;



						// A base percentage below 100, or the zero own base of the untaxed path,
						// leaves an exempted base equal to the untaxed part of the value.
						if (icms_baseCalculo < 100)
						{
							if (naoIncluirValorFreteBaseCalculoICMS == true)
								baseCalculoICMSDesonerado = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotal_Desconto_Acrecimo - icms_temp_baseCalculoICMS, 2);
							else
								baseCalculoICMSDesonerado = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotalLiquido - icms_temp_baseCalculoICMS, 2);
						}
					}



					// The exempted ICMS is valued at the saved rate, falling back to the
					// interstate internal rate. BaseSimples example: exempted base 400 at 18 gives
					// 72.
					if (motivoDesoneracaoICMS != CodigoMotivoDesoneracaoICMS.Nenhum)
					{
						if (icms_aliquotaBaseCalculo == 0)
							icms_aliquotaBaseCalculo = regraICMSInterestadual.AliquotaICMSInterna;

						if (icms_aliquotaBaseCalculo > 0)
						{
							switch (formatoCalculoIcmsDesonerado)
							{
								case FormatoCalculoIcmsDesonerado.BaseSimples:
									ValorICMSDesonerado = Evvavex.Util.ConversorHelper.Round(baseCalculoICMSDesonerado * icms_aliquotaBaseCalculo / 100, 2);
									break;
								// Gross-up format, where the inner term equals rate times base
								// percentage. Example: value 1000, rate 18, base percentage 60
								// gives 1000 × (1 - 0.108) / 0.82 - 1000 = 87.80. With a 100
								// percent base the result is zero.
								case FormatoCalculoIcmsDesonerado.BasePorDentroINGSE1563GO:
									ValorICMSDesonerado = Evvavex.Util.ConversorHelper.Round(((itemVenda.ValorTotalLiquido * (1 - ((icms_aliquotaBaseCalculo / 100) * (1 - ((100 - icms_baseCalculo) / 100)))) / (1 - (icms_aliquotaBaseCalculo / 100))) - itemVenda.ValorTotalLiquido), 2);
									break;
							}
						}
					}

					// A zero exempted value also clears its base and reason, so the item reports
					// no exemption at all.
					if (ValorICMSDesonerado == 0)
					{
						baseCalculoICMSDesonerado = 0;

						motivoDesoneracaoICMS = CodigoMotivoDesoneracaoICMS.Nenhum;
					}
					else
					{
						// ValorAbatimentoNaoTributavel is reset per item, so this simply records
						// the item's exempted ICMS as a deduction when the rule excludes it from
						// the invoice total.
						if (desconsideraIcmsDesoneradoTotalNF)
							ValorAbatimentoNaoTributavel += ValorICMSDesonerado;
					}

					// Se possuir o valor de abatimento não tributável, remove do valor isento/outros e utiliza na nota fiscal
					if (ValorAbatimentoNaoTributavel > 0)
					{
						// The deduction is taken from the bucket where the CST placed the value:
						// exempt for 20/30/40/41/70, and "other" for 50/90.
						if ((CST.Equals("20") || CST.Equals("30") || CST.Equals("40") || CST.Equals("41") || CST.Equals("70")))
							icms_valorIsento -= ValorAbatimentoNaoTributavel;
						else if (CST.Equals("50") || CST.Equals("90"))
							icms_valorOutrasICMS -= ValorAbatimentoNaoTributavel;
					}

					// For CST 00/20/51, own FCP uses the rate from the product or rule. The base
					// is either the full base before reduction or the reduced base.
					if (CST.Equals("00") || CST.Equals("20") || CST.Equals("51"))
					{
						if (icms_aliquotaICMSFCP > 0)
						{
							if (calcularValorFCPBaseCheia)
							{
								baseCalculoICMSFCP = tempICMSTotalRegrasICMS;
							}
							else
							{
								baseCalculoICMSFCP = icms_temp_baseCalculoICMS;
							}
							icms_valorICMSFCP = Evvavex.Util.ConversorHelper.Round(baseCalculoICMSFCP * icms_aliquotaICMSFCP / 100, 2);
						}
					}

					// Normal-regime companies compute DIFAL, the RS fund and validations. Simples
					// companies go to the else branch with no own ICMS.
					if (empresa.OptantePeloSimples == false)
					{
						#region Calculo DIFAL

						// DIFAL applies only when enabled, out of state, to a final consumer not
						// in state "EX", to non-contributors when so configured, and when the
						// product's ANP code (empty when null) is in the CodigoANPGerarDifal list.
						if (consideraDifal == true && DentroUF(empresa) == false && Venda.Cliente.Estado != "EX" && Venda.Cliente.ConsumidorFinal == true && (Venda.Configuracao.CalcularDIFALApenasClientesNaoContribuintesICMS == false || (Venda.Configuracao.CalcularDIFALApenasClientesNaoContribuintesICMS == true && Venda.Cliente.ContribuinteICMS == false)) && Jalritor.Util.Listas.CodigoANPGerarDifal.Contains(produto.CodigoANP ?? ""))
						{
							// Copia valor da aliquota interna para verificar se deve sobrepor com o calculo específico
							aliquotaInternaUFDestino = aliquotaInternaUFDestinoRegraICMS;

							// The destination internal rate must come from the ICMS rule or the
							// interstate rule, otherwise the calculation throws.
							if (aliquotaInternaUFDestino == 0)
							{
								aliquotaInternaUFDestino = regraICMSInterestadual.AliquotaICMSInterna;

								if (aliquotaInternaUFDestino == 0)
									throw new Exception("Aliquota interna do estado de destino (" + Venda.Cliente.Estado + " ) não informada.");
							}

							// Interstate rate: 4 for product origins 1, 2, 3 and 8; 7 from RS, SC,
							// PR, SP, RJ or MG to any state outside that list; 12 otherwise. For
							// example, an RS company selling to a BA client uses 7.
							if (produto.Origem == OrigemProduto._1 || produto.Origem == OrigemProduto._2 || produto.Origem == OrigemProduto._3 || produto.Origem == OrigemProduto._8)
								DIFAL_percentualAliquotaInternacional = 4;
							else
							{
								if ((empresa.Estado.Equals("RS") || empresa.Estado.Equals("SC") || empresa.Estado.Equals("PR") || empresa.Estado.Equals("SP") || empresa.Estado.Equals("RJ") || empresa.Estado.Equals("MG")) && (!Venda.Cliente.Estado.Equals("RS") && !Venda.Cliente.Estado.Equals("SC") && !Venda.Cliente.Estado.Equals("PR") && !Venda.Cliente.Estado.Equals("SP") && !Venda.Cliente.Estado.Equals("RJ") && !Venda.Cliente.Estado.Equals("MG")))
									DIFAL_percentualAliquotaInternacional = 7;
								else
									DIFAL_percentualAliquotaInternacional = 12;
							}

							// The FCP rate is looked up again with the DIFAL purpose and the
							// longest NCM prefix. A match replaces any rate from the product or
							// rule.
							if (cbxCalcularFCP == true && Venda.ConfiguracaoFCP != null)
							{
								for (int iNCM = 0; iNCM <= 6; iNCM++)
								{
									if (produto.NCM.Length >= (8 - iNCM))
									{
										var configuracaoFCP = Venda.ConfiguracaoFCP.Where(x => x.NCM.Equals(produto.NCM.Substring(0, 8 - iNCM)) && x.FinalidadeTributacao == FinalidadeTributacaoFCP.DIFAL).FirstOrDefault();
										if (configuracaoFCP != null)
										{
											icms_aliquotaICMSFCP = configuracaoFCP.Aliquota;
											break;
										}
									}
								}
							}

							// Difal_Brinodor always starts from the full value, which is net, IPI
							// and accessory expenses. The other types choose between the ICMS
							// base, the full value and the full value reduced by the rule
							// percentage.
							if (calcularCalculoDIFAL_InterestadualRegraICMS == TipoCalculoDIFAL.Difal_Brinodor)
								DIFAL_baseCalculo = itemVenda.ValorTotalLiquido + valorIPI + valorDespesasAcessorias;
							else
							{
								if (baseCalculoDifalRegraICMS.Equals(BaseCalculoDIFAL.BaseICMS))
								{
									DIFAL_baseCalculo = icms_temp_baseCalculoICMS;
								}
								else if (baseCalculoDifalRegraICMS.Equals(BaseCalculoDIFAL.BaseCheia))
								{
									DIFAL_baseCalculo = itemVenda.ValorTotalLiquido + valorIPI + valorDespesasAcessorias;
								}
								else if (baseCalculoDifalRegraICMS.Equals(BaseCalculoDIFAL.PercentualReducao))
								{
									DIFAL_baseCalculo = itemVenda.ValorTotalLiquido + valorIPI + valorDespesasAcessorias;
									// Example: full value 1000 with a rule percentage of 10 gives
									// a DIFAL base of 900.
									DIFAL_baseCalculo -= percentualBaseCalculoDifalRegraICMS * DIFAL_baseCalculo / 100;
								}
							}

							// Normal type: base times (internal minus interstate). Example: 1000
							// at 18 - 12 gives 60. With a base reduction percentage, the
							// interstate rate is not subtracted, and own ICMS is deducted from the
							// result afterwards instead.
							if (calcularCalculoDIFAL_InterestadualRegraICMS == TipoCalculoDIFAL.Normal)
							{
								DIFAL_valor = Evvavex.Util.ConversorHelper.Round(DIFAL_baseCalculo * (aliquotaInternaUFDestino - (percentualBaseCalculoDifalRegraICMS > 0 ? 0 : DIFAL_percentualAliquotaInternacional)) / 100, 2);
							}
							else if (calcularCalculoDIFAL_InterestadualRegraICMS == TipoCalculoDIFAL.Por_Fora)
							{
								// Gross-up type. Example: base 1000, interstate 12, internal 18.
								// Origin ICMS is 120, and 880 / 0.82 = 1073.17 becomes the new
								// base. 18 percent of it is 193.17, so the DIFAL is 193.17 - 120 =
								// 73.17.
								var DIFAL_valorTEMP_1 = Evvavex.Util.ConversorHelper.Round(DIFAL_baseCalculo * (DIFAL_percentualAliquotaInternacional) / 100, 2);
								var DIFAL_valorTEMP_2 = DIFAL_baseCalculo - DIFAL_valorTEMP_1;
								var DIFAL_valorTEMP_3 = DIFAL_valorTEMP_2 / (1 - (aliquotaInternaUFDestino / 100));
								var DIFAL_valorTEMP_4 = Evvavex.Util.ConversorHelper.Round(DIFAL_valorTEMP_3 * aliquotaInternaUFDestino / 100, 2);
								DIFAL_valor = DIFAL_valorTEMP_4 - DIFAL_valorTEMP_1;
								DIFAL_baseCalculo = DIFAL_valorTEMP_3;
							}
							else if (calcularCalculoDIFAL_InterestadualRegraICMS == TipoCalculoDIFAL.Difal_Brinodor)
							{
								// Example: base 1000, internal 18, FCP 2, interstate 12 gives a
								// divisor of (100 - 8) / 100 = 0.92, a base of 1086.96 and a DIFAL
								// of 6 percent, about 65.22. These values are not rounded here.
								var valorDifalOperacao = DIFAL_baseCalculo;
								var reducaoDifalOperacao = (100 - (aliquotaInternaUFDestino + icms_aliquotaICMSFCP - DIFAL_percentualAliquotaInternacional)) / 100;
								DIFAL_baseCalculo = valorDifalOperacao / reducaoDifalOperacao;
								DIFAL_valor = DIFAL_baseCalculo * (aliquotaInternaUFDestino - DIFAL_percentualAliquotaInternacional) / 100;
							}


							if (percentualBaseCalculoDifalRegraICMS > 0)
								DIFAL_valor -= icms_valor;

							// The origin-state share comes from a helper keyed by the current year
							// and is rounded. The destination gets the exact remainder, so the two
							// always add up to DIFAL_valor.
							valorDifalUFOrigem = Evvavex.Util.ConversorHelper.Round(DIFAL_valor * Jalritor.Util.NFe.GrupoPartilhaICMSHelper.PercentualPartilhaDiferencialAliquota(DateTime.Now.Year, Jalritor.Util.NFe.GrupoPartilhaICMSHelper.TipoGrupoPartilha.UF_Origem) / 100, 2);

							valorDifalUFDestino = DIFAL_valor - valorDifalUFOrigem;

							// FCP on DIFAL uses the DIFAL base or the full base, left unrounded
							// until output. It is cleared when FCP is disabled or has no rate.
							if (cbxCalcularFCP == true && icms_aliquotaICMSFCP > 0)
							{
								if (calcularValorFCPBaseCheia)
								{
									baseCalculoICMSFCP = tempICMSTotalRegrasICMS;
								}
								else
								{
									baseCalculoICMSFCP = DIFAL_baseCalculo;
								}
								icms_valorICMSFCP = baseCalculoICMSFCP * (icms_aliquotaICMSFCP / 100);
							}
							else
							{
								baseCalculoICMSFCP = 0;
								icms_valorICMSFCP = 0;
							}
						}

						#endregion

						// The RS reform fund applies to in-state items whose NCM is in the
						// configured list or starts with one of its entries, when the fund
						// percentage is positive.
						if (DentroUF(empresa) == true && PercentualFundoReformaRSTemp > 0 && VerificaNCMFundoReformaRS(ncmsFundoReformaRS, produto.NCM))
						{
							// The fund uses the item's ICMS rate, falling back to the company
							// state's internal rate.
							percentualAliquotaICMFederacaoSobreDIFAL = icms_aliquota;

							if (percentualAliquotaICMFederacaoSobreDIFAL == 0)
							{
								percentualAliquotaICMFederacaoSobreDIFAL = temp_icms_aliquotaInterestadual;
							}

							if (percentualAliquotaICMFederacaoSobreDIFAL > 0)
							{
								var ValorTotalItemVendaumTEMP = itemVenda.ValorTotal_Desconto_Acrecimo + itemVenda.ValorFrete + valorIPI;

								// When the item has own ICMS, that ICMS and its base are reported.
								// Otherwise the ICMS is estimated on value plus freight plus IPI,
								// converted through a two-decimal formatted value.
								if (icms_valor > 0)
								{
									ValorFundoReformaRS = icms_valor;
									ValorBaseFundoReformaRS = icms_temp_baseCalculoICMS;
								}
								else
								{
									ValorFundoReformaRS = Evvavex.Util.ConversorHelper.Decimal(Evvavex.Util.FormatHelper.Valor(ValorTotalItemVendaumTEMP * percentualAliquotaICMFederacaoSobreDIFAL / 100, 2, 2));
									ValorBaseFundoReformaRS = ValorTotalItemVendaumTEMP;
								}


								var aliquotaFederacao = percentualAliquotaICMFederacaoSobreDIFAL;
								// Deposit = gross-up of the total at the rate times the fund
								// percentage. Example: total 1000 at 17 gives 1000 / 0.83 - 1000 =
								// 204.82, and at 10 percent the deposit is 20.48.
								var valorFederacaoTEMP = ValorTotalItemVendaumTEMP / (1 - (aliquotaFederacao / 100)) - ValorTotalItemVendaumTEMP;
								valorFederacaoTEMP = Evvavex.Util.ConversorHelper.Decimal(Evvavex.Util.FormatHelper.Valor((valorFederacaoTEMP * (PercentualFundoReformaRSTemp / 100)), 2, 2));
								ValorDepositoFundoReformaRS = valorFederacaoTEMP;
							}
						}

						// Normal-regime items must end with a CST, and "0" counts as missing. The
						// message names the applied rule code when there is one.
						if (string.IsNullOrWhiteSpace(CST) || CST.Equals("0"))
						{
							var msgCSTNaoInformado = string.Format("Código do CST não informado para o produto {0}", produto.Cod);
							if (regraICMSInformada > 0)
								msgCSTNaoInformado += string.Format(" Regra de ICMS: {0}", regraICMSInformada);
							throw new Exception(msgCSTNaoInformado);
						}

						// A rate above 50 is rejected as out of range for normal-regime items.
						if (icms_aliquota > 50)
						{
							var msgAliquotaIcmsMaiorQue50 = string.Format("Alíquota superior ao permitido para o produto {0}", produto.Cod);
							if (regraICMSInformada > 0)
								msgAliquotaIcmsMaiorQue50 += string.Format(" Regra de ICMS: {0}", regraICMSInformada);
							throw new Exception(msgAliquotaIcmsMaiorQue50);
						}
					}
					else
					{
						// Simples items report no own ICMS. Their whole value plus IPI and any ST
						// goes under "other".
						icms_temp_baseCalculoICMS = 0;

						icms_aliquota = 0;

						icms_valor = 0;

						icms_valorIsento = 0;

						icms_valorOutrasICMS = itemVenda.ValorTotalLiquido + valorIPI + icms_valorST;

						// A CSOSN is required, and "N" counts as missing.
						if (string.IsNullOrWhiteSpace(CSOSN) || CSOSN.Equals("N"))
							throw new Exception(string.Format("Empresa optante pelo simples sem a informação do código do CSOSN no produto {0}", produto.Cod));

						// An empty CST defaults to "40" so the origin-prefixed CST built later
						// always has a tax part.
						if (string.IsNullOrEmpty(CST))
							CST = "40";

						if (CSOSN.Equals("500"))
							CFOP = RetornaCodigoFiscalNaturezaOperacao(empresa, TipoCFOP.SubstituicaoTributaria);

						// The Simples credit applies to CSOSN 101 and 201 when the company has a
						// rate. The base follows the same IPI and freight choices as ICMS.
						// Example: base 1000 at 2.5 gives 25.
						if (empresa.AliquotaSimplesNacional > 0)
						{
							if (CSOSN.Equals("101") || CSOSN.Equals("201"))
							{
								if (incluirIPIBaseCalculoICMS)
								{
									if (naoIncluirValorFreteBaseCalculoICMS)
										SN_baseCalculo = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotal_Desconto_Acrecimo + valorIPI, 2);
									else
										SN_baseCalculo = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotalLiquido + valorIPI + icms_precoPauta + valorICMSModificado, 2);
								}
								else
								{
									if (naoIncluirValorFreteBaseCalculoICMS)
										SN_baseCalculo = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotal_Desconto_Acrecimo, 2);
									else
										SN_baseCalculo = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotalLiquido + icms_precoPauta + valorICMSModificado, 2);
								}

								SN_aliquota = empresa.AliquotaSimplesNacional;

								SN_valor = Evvavex.Util.ConversorHelper.Round(SN_baseCalculo * SN_aliquota / 100, 2);
							}
						}
					}

					#region ICMS Efetivo

					// Effective ICMS is informed for CST 60 (normal regime) or CSOSN 500
					// (Simples). The rate falls back from the product rate to the product internal
					// rate and then to the interstate internal rate, and the base percentage
					// defaults to 100.
					if ((CST.Equals("60") && !empresa.OptantePeloSimples) || (CSOSN.Equals("500") && empresa.OptantePeloSimples))
					{
						if (icms_aliquotaBase > 0)
							icms_aliquota = icms_aliquotaBase;

						if (icms_aliquotaBase == 0 && icms_aliquotaInterestadual > 0)
							icms_aliquota = icms_aliquotaInterestadual;

						if (icms_aliquota == 0)
							icms_aliquota = regraICMSInterestadual.AliquotaICMSInterna;

						if (icms_baseCalculo == 0)
							icms_baseCalculo = 100;

						// With no rate found, the effective base stays zero and so does the
						// effective value.
						if (icms_aliquota != 0)
						{
							if (incluirIPIBaseCalculoICMS)
							{
								if (naoIncluirValorFreteBaseCalculoICMS)
									BaseCalculoICMSEfetivo = Evvavex.Util.ConversorHelper.Round((itemVenda.ValorTotal_Desconto_Acrecimo + valorIPI) * icms_baseCalculo / 100, 2);
								else
									BaseCalculoICMSEfetivo = Evvavex.Util.ConversorHelper.Round((itemVenda.ValorTotalLiquido + valorIPI + icms_precoPauta + valorICMSModificado) * icms_baseCalculo / 100, 2);
							}
							else
							{
								if (naoIncluirValorFreteBaseCalculoICMS)
									BaseCalculoICMSEfetivo = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotal_Desconto_Acrecimo * icms_baseCalculo / 100, 2);
								else
									BaseCalculoICMSEfetivo = Evvavex.Util.ConversorHelper.Round((itemVenda.ValorTotalLiquido + icms_precoPauta + valorICMSModificado) * icms_baseCalculo / 100, 2);
							}
						}

						AliquotaICMSEfetivo = icms_aliquota;

						// The own rate is cleared so the item reports the rate only as effective
						// ICMS, not as own ICMS.
						icms_aliquota = 0;

						ValorICMSEfetivo = Evvavex.Util.ConversorHelper.Round(BaseCalculoICMSEfetivo * AliquotaICMSEfetivo / 100, 2);

						// Companies opted into ROT ST selling to final consumers report no
						// effective ICMS.
						if (empresa.OptanteROTST && Venda.Cliente.ConsumidorFinal)
						{
							AliquotaICMSEfetivo = 0;

							ValorICMSEfetivo = 0;

							BaseCalculoICMSEfetivo = 0;
						}
					}

					#endregion
				}
				else
				{
					// Service items carry no ICMS, DIFAL, FCP or Simples values, and their whole
					// discounted value is reported as exempt.
					icms_temp_baseCalculoICMS = 0;

					icms_aliquota = 0;

					icms_valor = 0;

					icms_valorIsento = itemVenda.ValorTotal_Desconto_Acrecimo;

					icms_valorOutrasICMS = 0;

					icms_temp_baseCalculoST = 0;

					icms_aliquotaInterestadualDifal = 0;

					DIFAL_percentualAliquotaInternacional = 0;

					aliquotaInternaUFDestino = 0;

					DIFAL_valor = 0;

					valorDifalUFDestino = 0;

					valorDifalUFOrigem = 0;

					icms_aliquotaICMSFCP = 0;

					icms_valorICMSFCP = 0;

					baseCalculoICMSFCP = 0;

					SN_aliquota = 0;

					SN_baseCalculo = 0;

					SN_valor = 0;
				}

				// Accessory expenses are added to "other" for every item, services included, after
				// all CST branches.
				icms_valorOutrasICMS += valorDespesasAcessorias;

				// Clamps the exempt amount, which can go negative when IPI, pauta or freight push
				// the base above the net value.
				if (icms_valorIsento < 0)
					icms_valorIsento = 0;

				// CFOP precedence: the rule's destination CFOP, then the CFOP set by the nature
				// and CST branches, then the product's CFOP, used only when empty and the
				// configuration allows it.
				if (!string.IsNullOrEmpty(temp_CFOP))
					CFOP = temp_CFOP;
				else if (string.IsNullOrEmpty(CFOP) && Venda.Configuracao.SolicitarCFOPProduto)
				{
					CFOP = cfopInicial;
				}

				if (string.IsNullOrWhiteSpace(CFOP))
					throw new Exception(string.Format("CFOP não informado na natureza de operação ou nas regras de ICMS ou no produto {0}", produto.Cod));

				// Normal-regime items never report a CSOSN, even if a rule supplied one.
				if (!empresa.OptantePeloSimples)
					CSOSN = string.Empty;

				// For one portal client code, companies other than 1 report origin 1 as 2. This
				// changes the product object in the sale, so later items and the origin checks
				// below see the new value.
				if (Venda.CodigoClientePortal == 2631 && empresa.Cod != 1)
				{
					if (produto.Origem == OrigemProduto._1)
						produto.Origem = OrigemProduto._2;
				}

				// The CST becomes the origin's integer value followed by the tax CST. For example,
				// an origin value of 2 with CST "60" gives "260".
				CST = (int)produto.Origem + CST;

				#region IRRF

				// IRRF runs after ICMS and IPI because, for goods, its base adds freight,
				// expenses, ST, FCP-ST and IPI to the item value.
				CalcularIRRF(empresa, itemVenda, produto, valorOutrasDeducoesNFSe, Venda.Cliente.AliquotaIRRF, itemVenda.ValorFrete + valorDespesasAcessorias + icms_valorST + icms_valorICMSFCPST + valorIPI, out valorIRRFAliquota, out valorIRRF, out baseCalculoIRRF);

				#endregion

				#region Monta os Objetos

				produtoImposto = new ProdutoImposto();
				// The object is added before being filled. The list holds the reference, so later
				// assignments and the PIS/COFINS calls still reach the returned item.
				produtoImpostosRetorno.Add(produtoImposto);

				produtoImposto.CodChave = itemVenda.CodChave;
				produtoImposto.CodProduto = itemVenda.CodProduto;

				produtoImposto.Servico = itemVenda.Servico;
				produtoImposto.ValorUnitario = itemVenda.ValorUnitario;
				produtoImposto.QuantidadeLiquida = itemVenda.QuantidadeLiquida;
				produtoImposto.ValorAcrescimo = itemVenda.ValorAcrescimo;
				produtoImposto.ValorDesconto = itemVenda.ValorDesconto;
				produtoImposto.ValorFrete = itemVenda.ValorFrete;

				produtoImposto.CFOP = CFOP;

				produtoImposto.CodRegraICMSInformada = regraICMSInformada;

				produtoImposto.CodigoBeneficioFiscal = codigoBeneficioFiscal;

				produtoImposto.CSTIPI = natureza_IPI;

				produtoImposto.AliquotaICMS = icms_aliquota;

				produtoImposto.BaseCalculoICMS = icms_temp_baseCalculoICMS;

				produtoImposto.ValorICMS = icms_valor;

				produtoImposto.MensagemICMS = icms_mensagem;

				produtoImposto.ValorIsentoICMS = icms_valorIsento;

				produtoImposto.ValorOutrasICMS = icms_valorOutrasICMS;

				// The ST base is kept unrounded during the calculation, because the gross-up
				// divides it, and is rounded only here.
				produtoImposto.BaseCalculoICMSST = Evvavex.Util.ConversorHelper.Round(icms_temp_baseCalculoST, 2);

				// Holds the destination internal rate used for ST, not an ST-specific rate.
				produtoImposto.AliquotaICMSST = icms_aliquotaInterestadualDifal;

				produtoImposto.ValorICMSST = icms_valorST;

				produtoImposto.MVA = icms_mvaST;

				produtoImposto.ValorDespesasAcessorias = valorDespesasAcessorias;

				produtoImposto.PrecoPautaICMSST = icms_precoPautaST;

				produtoImposto.BaseCalculoICMSSN = SN_baseCalculo;

				produtoImposto.AliquotaICMSSN = SN_aliquota;

				produtoImposto.ValorICMSSN = SN_valor;

				produtoImposto.AliquotaICMSDiferido = icms_aliquotaICMSDiferido;

				produtoImposto.ValorICMSDiferido = icms_valorICMSDiferido;

				produtoImposto.ValorICMSOperacao = icms_valorICMSOperacao;

				produtoImposto.AliquotaICMSEfetivo = AliquotaICMSEfetivo;

				produtoImposto.BaseCalculoICMSEfetivo = BaseCalculoICMSEfetivo;

				produtoImposto.ValorICMSEfetivo = ValorICMSEfetivo;

				produtoImposto.BaseCalculoICMSDesonerado = baseCalculoICMSDesonerado;
				produtoImposto.ValorICMSDesonerado = ValorICMSDesonerado;
				produtoImposto.CodigoMotivoDesoneracaoICMS = motivoDesoneracaoICMS;
				produtoImposto.ValorAbatimento = ValorAbatimentoNaoTributavel;

				produtoImposto.BaseCalculoDifal = DIFAL_baseCalculo;
				// Holds the interstate percentage (4, 7 or 12) used by DIFAL, while
				// AliquotaInternaUFDestino carries the internal rate.
				produtoImposto.AliquotaDifal = DIFAL_percentualAliquotaInternacional;
				produtoImposto.AliquotaInternaUFDestino = aliquotaInternaUFDestino;
				produtoImposto.ValorDifal = DIFAL_valor;
				produtoImposto.ValorDifalUFOrigem = Evvavex.Util.ConversorHelper.Round(valorDifalUFOrigem, 2);
				produtoImposto.ValorDifalUFDestino = Evvavex.Util.ConversorHelper.Round(valorDifalUFDestino, 2);

				produtoImposto.BaseCalculoICMSFCP = Evvavex.Util.ConversorHelper.Round(baseCalculoICMSFCP, 2);
				produtoImposto.AliquotaICMSFCP = Evvavex.Util.ConversorHelper.Round(icms_aliquotaICMSFCP, 2);
				produtoImposto.ValorICMSFCP = Evvavex.Util.ConversorHelper.Round(icms_valorICMSFCP, 2);

				produtoImposto.BaseCalculoICMSFCPST = Evvavex.Util.ConversorHelper.Round(baseCalculoICMSFCPST, 2);
				produtoImposto.AliquotaICMSFCPST = Evvavex.Util.ConversorHelper.Round(icms_aliquotaICMSFCPST, 2);
				produtoImposto.ValorICMSFCPST = Evvavex.Util.ConversorHelper.Round(icms_valorICMSFCPST, 2);

				produtoImposto.CST = CST;

				produtoImposto.CSOSN = CSOSN;

				produtoImposto.AliquotaIRRFRetido = valorIRRFAliquota;

				produtoImposto.ValorIRRFRetido = valorIRRF;

				produtoImposto.BaseCalculoIRRFRetido = baseCalculoIRRF;

				produtoImposto.AliquotaINSSRetido = INSS_aliquota;

				produtoImposto.BaseCalculoINSS = INSS_baseCalculo;

				produtoImposto.ValorINSSRetido = INSS_valor;

				produtoImposto.AliquotaCSLLRetido = CSLL_aliquota;

				produtoImposto.ValorCSLLRetido = CSLL_valorRetido;

				produtoImposto.BaseCalculoISSQN = ISSQN_baseCalculo;

				produtoImposto.AliquotaISSQN = ISSQN_aliquota;

				produtoImposto.ValorISSQN = ISSQN_valor;

				// The ISSQN base is reported as withheld only when there is a withheld value.
				produtoImposto.BaseCalculoISSQNRetido = ISSQN_valorRetido > 0 ? ISSQN_baseCalculo : 0;

				produtoImposto.ValorISSQNRetido = ISSQN_valorRetido;

				produtoImposto.ValorOutrasDeducoesNFSe = valorOutrasDeducoesNFSe;

				produtoImposto.QuantidadeLiquidaTributavel = quantidadeLiquidaTributavel;

				produtoImposto.ValorUnitarioTributavel = valorUnitarioTributavel;

				produtoImposto.AliquotaIPI = aliquotaIPI;
				produtoImposto.BaseCalculoIPI = baseCalculoIPI;
				produtoImposto.ValorIPI = valorIPI;

				produtoImposto.ValorCDO = Evvavex.Util.ConversorHelper.Round(cdo, 2);

				produtoImposto.ValorFETHAB = Evvavex.Util.ConversorHelper.Round(fethab, 2);

				produtoImposto.ValorIMAFIR = Evvavex.Util.ConversorHelper.Round(imafir, 2);

				produtoImposto.ValorFUNDERSUL = Evvavex.Util.ConversorHelper.Round(fundersul, 2);

				produtoImposto.ValorFUNDEMS = Evvavex.Util.ConversorHelper.Round(fundens, 2);

				produtoImposto.ValorIAGRO = Evvavex.Util.ConversorHelper.Round(iagro, 2);

				produtoImposto.ValorFUNDEINFRA = Evvavex.Util.ConversorHelper.Round(fundeinfra, 2);

				produtoImposto.PercentualAliquotaICMFundoReformaRS = percentualAliquotaICMFederacaoSobreDIFAL;

				produtoImposto.ValorBaseICMFundoReformaRS = ValorBaseFundoReformaRS;

				produtoImposto.ValorICMFundoReformaRS = ValorFundoReformaRS;

				produtoImposto.ValorDepositoFundoReformaRS = ValorDepositoFundoReformaRS;

				// Federal tax transparency uses the import rate for origins 1, 2, 6 and 7, and the
				// domestic rate otherwise. State and municipal totals always use their own NCM
				// rates.
				if (produto.Origem == OrigemProduto._1 || produto.Origem == OrigemProduto._2 || produto.Origem == OrigemProduto._6 || produto.Origem == OrigemProduto._7)
					produtoImposto.ValorTotalTributosFederal = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotal_Desconto_Acrecimo * produto.NCMAliquotaFederalImportacao / 100, 2);
				else
					produtoImposto.ValorTotalTributosFederal = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotal_Desconto_Acrecimo * produto.NCMAliquotaFederal / 100, 2);

				produtoImposto.ValorTotalTributosEstadual = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotal_Desconto_Acrecimo * produto.NCMAliquotaEstadual / 100, 2);

				produtoImposto.ValorTotalTributosMunicipal = Evvavex.Util.ConversorHelper.Round(itemVenda.ValorTotal_Desconto_Acrecimo * produto.NCMAliquotaMunicipal / 100, 2);

				// PIS/COFINS read ICMS, ST, FCP, IPI, freight and deductions from the filled
				// object, so both calls must stay after all the assignments above.
				CalcularPisCofins(empresa, produto, ref produtoImposto, CFOPServicos);

				CalcularPisCofinsRetencao(empresa, produto, ref produtoImposto);

				#endregion

				#endregion
			}

			#endregion

			// The thresholds are checked against sale totals, so they run once after every item is
			// computed.
			AjustaRetencoesValoresMinimos(empresa, ref produtoImpostosRetorno);

			AjustaValorISSQN(ref produtoImpostosRetorno);

			return produtoImpostosRetorno;
		}

		/// <summary>
		/// Grosses the IPI base up for ICMS and IPI charged on themselves. Example: ICMS 17, IPI
		/// 10, base 1000 gives 0.187 / 0.813 × 1000, about 230.01, which is added to both the IPI
		/// and ICMS bases.
		/// </summary>
		private decimal CalcularMontanteICMS_IN97(decimal aliquotaICMS, decimal aliquotaIPI, decimal baseCalculoIPI)
		{
			decimal tempCalc1 = aliquotaICMS / 100.00M * (aliquotaIPI / 100.00M);
			decimal tempCalc2 = (aliquotaICMS / 100.00M + tempCalc1);
			decimal tempCalc3 = 1.00M - aliquotaICMS / 100.00M - tempCalc1;

			return ((tempCalc2 / tempCalc3) * baseCalculoIPI);
		}

		/// <summary>
		/// Items with an ISSQN rate are treated as one group at the first item's rate. If their
		/// rounded values do not add up to the rounded total of summed base times rate, the total
		/// is re-split by base share, with the last item absorbing the rounding.
		/// </summary>
		private void AjustaValorISSQN(ref List<ProdutoImposto> produtoImpostosRetorno)
		{
			List<ProdutoImposto> listItensComISSQN = produtoImpostosRetorno.Where(x => x.AliquotaISSQN > 0).ToList();
			if (listItensComISSQN.Count > 0)
			{
				// Soma do valor de ISSQN calculado por produto
				decimal valorTotalISSQNCalculado = listItensComISSQN.Sum(x => x.ValorISSQN);
				// Soma da base de cálculo do ISSQN
				decimal baseCalculoISSQN = listItensComISSQN.Sum(x => x.BaseCalculoISSQN);
				// Recupera o valor da aliquota
				decimal aliquotaISSQN = listItensComISSQN.Select(x => x.AliquotaISSQN).FirstOrDefault();
				// Ajusta o valor total
				decimal valorTotalISSQNAjustado = Evvavex.Util.ConversorHelper.DecimalABNT(baseCalculoISSQN * aliquotaISSQN / 100);

				// Example: bases 333.33, 333.33 and 333.34 at 5 percent. Each item gives 16.67
				// (sum 50.01), but the total is 50.00, so the items become 16.67, 16.67 and 50.00
				// - 33.34 = 16.66.
				if (valorTotalISSQNCalculado != valorTotalISSQNAjustado)
				{
					decimal valorTotalCalculado = 0;
					decimal valorTotalAnterior = 0;

					foreach (ProdutoImposto produtoImposto in listItensComISSQN)
					{
						decimal rateioISSQN = RateiaValorISSQN(baseCalculoISSQN, valorTotalISSQNAjustado, produtoImposto.BaseCalculoISSQN);

						valorTotalCalculado += rateioISSQN;

						// The last item is found by CodChave. Its share becomes the adjusted total
						// minus the previous shares only when the proportional shares miss the
						// total.
						if (produtoImposto.CodChave == listItensComISSQN.Select(x => x.CodChave).LastOrDefault())
						{
							if (valorTotalISSQNAjustado != valorTotalCalculado)
								rateioISSQN = valorTotalISSQNAjustado - valorTotalAnterior;
						}

						produtoImposto.ValorISSQN = rateioISSQN;

						valorTotalAnterior = valorTotalCalculado;

					}
				}
			}
		}

		// Valida valores de retenção de imposto conforme Nota técnica 2014/004
		private void AjustaRetencoesValoresMinimos(Empresa empresa, ref List<ProdutoImposto> produtoImpostosRetorno)
		{
			// Recupera o valor total de IRRF
			decimal valorTotalIRRF = produtoImpostosRetorno.Sum(x => x.ValorIRRFRetido);

			// Recupera o valor total de Pis/Cofins/CSLL
			decimal valorTotalPisCofinsCSLL = produtoImpostosRetorno.Sum(x => x.ValorPisRetencao + x.ValorCofinsRetencao + x.ValorCSLLRetido);

			// When the company exemption threshold is at least the sale's total IRRF, IRRF is
			// zeroed on every item; rates are kept. Example: threshold 10 and total 9.50 remove
			// all IRRF.
			if (empresa.ValorIRRFDispensadoRetencao >= valorTotalIRRF)
			{
				produtoImpostosRetorno.ForEach(x => x.ValorIRRFRetido = 0);
			}

			// PIS, COFINS and CSLL retentions are compared as one combined total, and all three
			// are zeroed together.
			if (empresa.ValorPisCofinsCSLLDispensadoRetencao >= valorTotalPisCofinsCSLL)
			{
				produtoImpostosRetorno.ForEach(x => { x.ValorPisRetencao = 0; x.ValorCofinsRetencao = 0; x.ValorCSLLRetido = 0; });
			}
		}
		/// <summary>
		/// Share of the total in proportion to the item base. Example: base 333.33 of 1000 with
		/// total 50 gives 16.67. The total base must be nonzero, because the percentage divides by
		/// it.
		/// </summary>
		private decimal RateiaValorISSQN(decimal baseCalculoTotalISSQN, decimal valorTotalISSQN, decimal baseCalculoItem)
		{
			decimal percentualItem = baseCalculoItem * 100 / baseCalculoTotalISSQN;
			return Evvavex.Util.ConversorHelper.Round(valorTotalISSQN * percentualItem / 100, 2);

		}

		/// <summary>
		/// An in-person interstate pickup counts as in-state. Otherwise the client and company
		/// states are compared without regard to case.
		/// </summary>
		private bool DentroUF(Empresa empresa)
		{
			if (Venda.VendaInterestadualRetiradaPresencial)
				return true;
			else
				return Venda.Cliente.Estado.ToLower().Equals(empresa.Estado.ToLower());
		}

		private Produto RetornaProduto(int cod)
		{
			Produto produto = Venda.Produtos.Where(x => x.Cod == cod).FirstOrDefault();

			if (produto == null)
				throw new Exception(String.Format("Não foi informado os dados cadastrais do produto {0} para calcular o imposto.", cod));

			return produto;
		}

		/// <summary>
		/// Takes rules for the client's state whose origin is the company's state or blank. Sorting
		/// the origin descending puts a specific origin before a blank one, so the specific rule
		/// wins.
		/// </summary>
		private RegraICMSInterestadual RetornaICMSProdutoInterestadual(Empresa empresa)
		{
			RegraICMSInterestadual regraICMSInterestadual = Venda.RegrasICMSInterestadual.Where(icms => icms.EstadoDestino.Equals(Venda.Cliente.Estado) && (icms.EstadoOrigem.Equals(empresa.Estado) || icms.EstadoOrigem == string.Empty)).OrderByDescending(icms => icms.EstadoOrigem).FirstOrDefault();

			if (regraICMSInterestadual == null)
				regraICMSInterestadual = new RegraICMSInterestadual();

			return regraICMSInterestadual;
		}

		/// <summary>
		/// The company state's internal rate from the generic (blank-origin) rule for that state,
		/// or zero when there is none.
		/// </summary>
		private decimal RetornaICMSAliquotaInternaEmpresaInterestadual(Empresa empresa)
		{

			return Venda.RegrasICMSInterestadual.Where(icms => icms.EstadoDestino.Equals(empresa.Estado) && icms.EstadoOrigem == "").Select(icms => icms.AliquotaICMSInterna).FirstOrDefault();
		}

		/// <summary>
		/// Out-of-state sales below the pauta price add the difference to the ICMS base. Example:
		/// pauta 12, price 10, quantity 5 adds 10, while in-state sales always get zero.
		/// </summary>
		private decimal ValorPauta(Empresa empresa, decimal precoPauta, decimal valorUnitario, decimal quantidadeLiquida)
		{
			decimal precoPautaICMS = 0;

			if (DentroUF(empresa) == false)
			{
				if (precoPauta > valorUnitario)
					precoPautaICMS = (precoPauta - valorUnitario) * quantidadeLiquida;
			}

			return precoPautaICMS;
		}

		/// <summary>
		/// Prorates the sale's accessory expenses by item value. Example: 100 over items 300, 300,
		/// 400 (total 1000) gives 30, 30 and a remainder of 40. Shares are capped so the running
		/// sum never exceeds the total, and any exception, such as a zero item total, yields zero.
		/// </summary>
		private decimal ValorDespesasAcessorias(bool ultimoItemLista, decimal valorTotal)
		{
			try
			{
				if (Venda.ValorDespesasAcessorias > 0)
				{
					decimal despesasAcessorias = 0;

					if (ultimoItemLista)
					{
						// The last item takes whatever remains and does not add to the running
						// sum. A remainder that is negative from earlier rounding becomes zero.
						despesasAcessorias = Venda.ValorDespesasAcessorias - ValorTotalDespesasAcessorias;
					}
					else
					{
						despesasAcessorias = Evvavex.Util.ConversorHelper.Round((Venda.ValorDespesasAcessorias * (valorTotal / Venda.ValorTotalItensVenda)), 2);

						if (ValorTotalDespesasAcessorias + despesasAcessorias > Venda.ValorDespesasAcessorias)
							despesasAcessorias = Venda.ValorDespesasAcessorias - ValorTotalDespesasAcessorias;

						ValorTotalDespesasAcessorias += despesasAcessorias;
					}

					if (despesasAcessorias < 0)
						despesasAcessorias = 0;

					return despesasAcessorias;
				}
				else
					return 0;
			}
			catch (Exception)
			{
				return 0;
			}
		}

		/// <summary>
		/// Prorates NFS-e deductions like accessory expenses. In percentage mode it rebuilds the
		/// sale's deduction total from each item's percentage instead. Example: 10 percent over
		/// items 500 and 500 gives 50 and 50, and the sale total becomes 100. Any exception yields
		/// zero.
		/// </summary>
		private decimal ValorOutrasDeducoesNFSe(bool ultimoItemLista, decimal valorTotal, bool temPercentualDeducaoProdutoNatureza, decimal percentualDeducaoProdutoNatureza)
		{
			try
			{
				if (Venda.ValorOutrasDeducoesNFSE > 0 | temPercentualDeducaoProdutoNatureza)
				{
					decimal outrasDeducoes = 0;

					if (ultimoItemLista)
					{
						// In percentage mode the last item's own amount is added to the sale total
						// before taking the remainder, so the remainder equals that amount.
						if (temPercentualDeducaoProdutoNatureza)
						{
							outrasDeducoes = Evvavex.Util.ConversorHelper.Round((valorTotal * (percentualDeducaoProdutoNatureza / 100)), 2);

							Venda.ValorOutrasDeducoesNFSE += outrasDeducoes;
						}

						outrasDeducoes = Venda.ValorOutrasDeducoesNFSE - ValorTotalOutrasDecucoesNFSE;
					}
					else
					{
						// This proportional share is replaced in percentage mode by the item's own
						// percentage amount.
						outrasDeducoes = Evvavex.Util.ConversorHelper.Round((Venda.ValorOutrasDeducoesNFSE * (valorTotal / Venda.ValorTotalItensVenda)), 2);

						if (temPercentualDeducaoProdutoNatureza)
						{
							// The accumulated total is reset on the first deduction only, and
							// each item's percentage amount is added to it. The cap check below
							// therefore compares against a running sale total.
							if (ValorTotalOutrasDecucoesNFSE == 0)
								Venda.ValorOutrasDeducoesNFSE = 0;

							outrasDeducoes = Evvavex.Util.ConversorHelper.Round((valorTotal * (percentualDeducaoProdutoNatureza / 100)), 2);

							Venda.ValorOutrasDeducoesNFSE += outrasDeducoes;
						}

						if (ValorTotalOutrasDecucoesNFSE + outrasDeducoes > Venda.ValorOutrasDeducoesNFSE)
							outrasDeducoes = Venda.ValorOutrasDeducoesNFSE - ValorTotalOutrasDecucoesNFSE;

						ValorTotalOutrasDecucoesNFSE += outrasDeducoes;
					}

					if (outrasDeducoes < 0)
						outrasDeducoes = 0;

					return outrasDeducoes;
				}
				else
					return 0;
			}
			catch (Exception)
			{
				return 0;
			}
		}

		/// <summary>
		/// Only services get a rate. The product rate comes first, then the incidence rate for NFS
		/// sales with an incidence city, then the client city's rate for non-NFS models, and
		/// finally the company rate.
		/// </summary>
		private decimal AliquotaISSQN(Empresa empresa, bool servico, decimal aliquotaISSQNProduto)
		{
			decimal temp_ISSQN_aliquota = 0;


			if (servico)
			{
				// Pega a aliquota de ISSQN no cadastro do produto
				temp_ISSQN_aliquota = aliquotaISSQNProduto;

				if (temp_ISSQN_aliquota == 0 && Venda.ModeloNF.Equals("NFS") && Venda.CodCidadeIBGEIncidenciaISSQN > 0)
				{
					temp_ISSQN_aliquota = Venda.AliquotaIncidenciaISSQN;
				}

				// Caso a aliquota for 0 e o modelo não for NFS, pega a aliquota de ISSQN do cadastro de cidades
				if (temp_ISSQN_aliquota == 0 && !Venda.ModeloNF.Equals("NFS"))
				{
					temp_ISSQN_aliquota = Venda.Cliente.AliquotaISSQNCidade;
				}

				// Caso a aliquota do cadastro de cidades for 0, prioriza pega a aliquota de ISSQN do cadastro de empresas
				if (temp_ISSQN_aliquota == 0)
				{
					temp_ISSQN_aliquota = empresa.AliquotaISSQN;
				}
			}

			return temp_ISSQN_aliquota;
		}
		/// <summary>
		/// ISSQN needs the product or nature switch and a positive rate. For NFS, deductions are
		/// removed unless NFSeNaoConsiderarDeducoesBaseCalculoINSS is set, and ABNT rounding is
		/// used. Other models always remove deductions and round to two places.
		/// </summary>
		private void CalcularISSQN(Empresa empresa, ItemVenda itemVenda, Produto produto, decimal valorOutrasDeducoesNFSe, out decimal aliquotaISSQN, out decimal baseCalculoISSQN, out decimal valorISSQN, out decimal valorISSQNRetido)
		{
			baseCalculoISSQN = 0;
			valorISSQN = 0;
			valorISSQNRetido = 0;

			aliquotaISSQN = AliquotaISSQN(empresa, itemVenda.Servico, produto.AliquotaISSQN);

			if ((produto.CalcularISSQN == true || Venda.NaturezaOperacao.NFSeCalcularISSQN == true) && aliquotaISSQN > 0)
			{
				if (Venda.ModeloNF.Equals("NFS"))
				{
					baseCalculoISSQN = itemVenda.ValorTotal_Desconto_Acrecimo - (Venda.NaturezaOperacao.NFSeNaoConsiderarDeducoesBaseCalculoINSS.GetValueOrDefault() == true ? 0 : valorOutrasDeducoesNFSe);

					var cnaeInformadoProduto = produto.CNAE;

					if (string.IsNullOrEmpty(cnaeInformadoProduto))
						cnaeInformadoProduto = empresa.CNAE;

					// For one IBGE city code with incidence inside the municipality, a specific
					// CNAE (the product's, or the company's when empty) taxes only 40 percent of
					// the base. Example: 1000 becomes 400.
					if (empresa.CodCidadeIBGE == 4321006 && Venda.IncidenciaISSQN(empresa) == IncidenciaISSQN.Dentro_Municipio)
					{
						if (cnaeInformadoProduto.Equals("2330305"))
							baseCalculoISSQN = (baseCalculoISSQN * 40) / 100;
					}

					valorISSQN = baseCalculoISSQN * aliquotaISSQN / 100;
					valorISSQN = Evvavex.Util.ConversorHelper.DecimalABNT(valorISSQN);
				}
				else
				{
					baseCalculoISSQN = itemVenda.ValorTotal_Desconto_Acrecimo - valorOutrasDeducoesNFSe;// Retira do valor diferente de serviço as deduções para ISSQN

					valorISSQN = Evvavex.Util.ConversorHelper.Round(baseCalculoISSQN * aliquotaISSQN / 100, 2);
				}

				valorISSQNRetido = CalcularISSQNRetido(valorISSQN, produto);
			}
		}

		/// <summary>
		/// The whole ISSQN value is withheld when the nature of operation or the product requires
		/// it; there is no partial withholding.
		/// </summary>
		private decimal CalcularISSQNRetido(decimal valorISSQN, Produto produto)
		{
			if (Venda.NaturezaOperacao.NFSeReterISSQN || produto.ReterISSQN)
				return valorISSQN;
			else
				return 0;
		}

		/// <summary>
		/// INSS applies when the product or the nature asks for it, at the company rate. For
		/// non-NFS models only the value is set, so the reported base stays zero.
		/// </summary>
		private void CalcularINSS(Empresa empresa, ItemVenda itemVenda, Produto produto, decimal valorOutrasDeducoesNFSe, out decimal baseCalculoINSS, out decimal aliquotaINSS, out decimal valorINSS)
		{
			baseCalculoINSS = 0;
			aliquotaINSS = 0;
			valorINSS = 0;

			if (produto.CalcularINSS == false && Venda.NaturezaOperacao.NFSeReterINSS == false)
				return;

			aliquotaINSS = empresa.AliquotaINSS;

			if (Venda.ModeloNF.Equals("NFS"))
			{
				baseCalculoINSS = itemVenda.ValorTotal_Desconto_Acrecimo - (Venda.NaturezaOperacao.NFSeNaoConsiderarDeducoesBaseCalculoINSS.GetValueOrDefault() == true ? 0 : valorOutrasDeducoesNFSe); // Retira do valor diferente de serviço as deduções para INSS

				var cnaeInformadoProduto = produto.CNAE;

				if (string.IsNullOrEmpty(cnaeInformadoProduto))
					cnaeInformadoProduto = empresa.CNAE;

				// The same city and CNAE condition as in ISSQN cuts the INSS base to 40 percent.
				if (empresa.CodCidadeIBGE == 4321006 && Venda.IncidenciaISSQN(empresa) == IncidenciaISSQN.Dentro_Municipio)
				{
					if (cnaeInformadoProduto.Equals("2330305"))
						baseCalculoINSS = (baseCalculoINSS * 40) / 100;
				}

				valorINSS = baseCalculoINSS * aliquotaINSS / 100;
				valorINSS = Evvavex.Util.ConversorHelper.DecimalABNT(valorINSS);
			}
			else
			{
				valorINSS = Evvavex.Util.ConversorHelper.Round((itemVenda.ValorTotal_Desconto_Acrecimo - (Venda.NaturezaOperacao.NFSeNaoConsiderarDeducoesBaseCalculoINSS.GetValueOrDefault() == true ? 0 : valorOutrasDeducoesNFSe)) * aliquotaINSS / 100, 2);       // Retira do valor diferente de serviço as deduções para INSS
			}
		}

		/// <summary>
		/// IRRF applies only to legal-entity clients when the product or nature enables it. The
		/// rate comes from the client, then the product, then the company. Services with a positive
		/// value use the value minus deductions, while other items add the extra amounts passed in.
		/// </summary>
		private void CalcularIRRF(Empresa empresa, ItemVenda itemVenda, Produto produto, decimal valorOutrasDeducoesNFSe, decimal aliquotaIRRFCliente, decimal valoresDeAcrescimos, out decimal aliquotaIRRF, out decimal valorIRRF, out decimal baseCalculoIRRF)
		{
			aliquotaIRRF = 0;

			valorIRRF = 0;

			baseCalculoIRRF = 0;

			if (Venda.Cliente.TipoPessoa == TipoPessoa.Juridica && (produto.CalcularIRRF == true || Venda.NaturezaOperacao.NFSeReterIRRF.GetValueOrDefault() == true))
			{
				if (aliquotaIRRFCliente > 0)
					aliquotaIRRF = aliquotaIRRFCliente;
				else if (produto.AliquotaIRRF > 0)
					aliquotaIRRF = produto.AliquotaIRRF;
				else
					aliquotaIRRF = empresa.AliquotaIRRF;

				if (itemVenda.Servico & itemVenda.ValorTotal > 0)
				{
					baseCalculoIRRF = itemVenda.ValorTotal_Desconto_Acrecimo - (Venda.NaturezaOperacao.NFSeNaoConsiderarDeducoesBaseCalculoIRRF.GetValueOrDefault() == true ? 0 : valorOutrasDeducoesNFSe);                                        // Retira do valor diferente de serviço as deduções para IRRF
				}
				else
				{
					baseCalculoIRRF = itemVenda.ValorTotal_Desconto_Acrecimo + valoresDeAcrescimos;                                                                     // Soma os valores de acréscimos na base do IRRF
				}

				valorIRRF = Evvavex.Util.ConversorHelper.Round(baseCalculoIRRF * aliquotaIRRF / 100, 2);
			}
		}

		/// <summary>
		/// The company rate is always reported, even when nothing is withheld. CSLL is withheld for
		/// legal-entity clients with a positive item value, always net of the deductions.
		/// </summary>
		private void CalcularCSLL(Empresa empresa, ItemVenda itemVenda, Produto produto, decimal valorOutrasDeducoesNFSe, out decimal aliquotaCSLL, out decimal valorCSLL)
		{
			aliquotaCSLL = empresa.AliquotaCSLL;

			valorCSLL = 0;

			if (Venda.Cliente.TipoPessoa == TipoPessoa.Juridica)
			{
				if ((produto.ReterCSLL == true || Venda.NaturezaOperacao.NFSeReterCSLL.GetValueOrDefault() == true) && itemVenda.ValorTotal > 0)
				{
					valorCSLL = Evvavex.Util.ConversorHelper.Round((itemVenda.ValorTotal_Desconto_Acrecimo - valorOutrasDeducoesNFSe) * aliquotaCSLL / 100, 2);    // Retira do valor diferente de serviço as deduções para CSLL
				}
			}
		}

		/// <summary>
		/// Example: quantity 24 with a divisor factor of 12 gives 2 tax units, and the unit value
		/// is the item total divided by 2. A multiplier multiplies instead, and with no factor both
		/// outputs are null.
		/// </summary>
		private void CalcularUnidadeTributavel(ItemVenda itemVenda, Produto produto, out decimal? quantidadeLiquidaTributavel, out decimal? valorUnitarioTributavel)
		{
			if (produto.ConversorUnidadeTributavel > 0)
			{
				if (produto.TipoConversorUnidadeTributavel == TipoConversorUnidadeTributavel.Divisor)
					quantidadeLiquidaTributavel = Evvavex.Util.ConversorHelper.Round(itemVenda.QuantidadeLiquida / produto.ConversorUnidadeTributavel, 4);
				else
					quantidadeLiquidaTributavel = Evvavex.Util.ConversorHelper.Round(itemVenda.QuantidadeLiquida * produto.ConversorUnidadeTributavel, 4);

				valorUnitarioTributavel = itemVenda.ValorTotal / quantidadeLiquidaTributavel;
			}
			else
			{
				quantidadeLiquidaTributavel = null;
				valorUnitarioTributavel = null;
			}
		}

		/// <summary>
		/// Picks the in-state or out-of-state CFOP of the nature of operation for the requested
		/// type, and an empty string for any other type.
		/// </summary>
		private string RetornaCodigoFiscalNaturezaOperacao(Empresa empresa, TipoCFOP tipoCFOP)
		{
			switch (tipoCFOP)
			{
				case TipoCFOP.Normal:
					if (DentroUF(empresa))
						return Venda.NaturezaOperacao.CFOPDentroUF;
					else
						return Venda.NaturezaOperacao.CFOPForaUF;
				case TipoCFOP.SubstituicaoTributaria:
					if (DentroUF(empresa))
						return Venda.NaturezaOperacao.CFOPDentroUFST;
					else
						return Venda.NaturezaOperacao.CFOPForaUFST;
				case TipoCFOP.Servicos:
					if (DentroUF(empresa))
						return Venda.NaturezaOperacao.CFOPDentroUFServico;
					else
						return Venda.NaturezaOperacao.CFOPForaUFServico;
				default:
					return String.Empty;
			}
		}

		/// <summary>
		/// "0" is turned into an empty string so later IsNullOrEmpty checks treat it as not
		/// informed.
		/// </summary>
		private void RecuperaCSTCSOSNNaturezaOperacao(Empresa empresa, out string CSTNaturezaOperacao, out string CSOSNNaturezaOperacao)
		{
			if (DentroUF(empresa))
			{
				CSTNaturezaOperacao = Venda.NaturezaOperacao.CSTDentroEstado;
				CSOSNNaturezaOperacao = Venda.NaturezaOperacao.CSOSNDentroEstado;
			}
			else
			{
				CSTNaturezaOperacao = Venda.NaturezaOperacao.CSTForaEstado;
				CSOSNNaturezaOperacao = Venda.NaturezaOperacao.CSOSNForaEstado;
			}

			if (CSTNaturezaOperacao.Equals("0"))
				CSTNaturezaOperacao = string.Empty;

			if (CSOSNNaturezaOperacao.Equals("0"))
				CSOSNNaturezaOperacao = string.Empty;
		}

		/// <summary>
		/// Fills the product-level ICMS defaults from the first matching row of the product's ICMS
		/// table. The ST base percentage always comes from the product and is never overwritten by
		/// the row.
		/// </summary>
		private void RecuperaICMSProduto(Empresa empresa, Produto produto, RegraICMSInterestadual regraICMSInterestadual, out string CST, out string CSOSN, out string CFOP, out decimal percentualBaseCalculoICMS, out decimal aliquotaICMS, out decimal aliquotaICMSInterna, out string mensagemICMS, out decimal percentualBaseCalculoICMSST, out decimal MVA, out decimal aliquotaICMSDiferido, out decimal aliquotaICMSFCP, ref string codigoBeneficioFiscal)
		{
			CST = string.Empty;
			CSOSN = string.Empty;
			CFOP = string.Empty;
			percentualBaseCalculoICMS = 0;
			aliquotaICMS = 0;
			aliquotaICMSInterna = 0;
			mensagemICMS = string.Empty;
			percentualBaseCalculoICMSST = produto.BaseCalculoST;
			MVA = 0;
			aliquotaICMSDiferido = 0;
			aliquotaICMSFCP = 0;

			Jalritor.Impostos.Cadastros.ProdutoICMS produtoICMS = null;

			IEnumerable<Jalritor.Impostos.Cadastros.ProdutoICMS> produtosICMS = Venda.ProdutosICMS.Where(x => x.CodProduto == produto.Cod).Select(icms => icms);

			if (DentroUF(empresa))
			{
				// In-state rows are marked with state "I". A company-specific row wins over the
				// generic row because of the descending sort.
				produtosICMS = produtosICMS.Where(x => x.Estado.Equals("I") && (x.CodEmpresa == empresa.Cod || x.CodEmpresa == 0)).OrderByDescending(x => x.CodEmpresa);
				produtoICMS = produtosICMS.FirstOrDefault();
			}
			else
			{
				// Out-of-state search order: client state for this company, region for this
				// company, client state generic, region generic.
				produtoICMS = produtosICMS.Where(x => x.Estado.Equals(Venda.Cliente.Estado) && x.CodEmpresa == empresa.Cod).FirstOrDefault();

				if (produtoICMS == null)
				{
					// Region rows are keyed "R1" or "R2". Any interstate region other than R1,
					// including that of an empty rule, looks for "R2".
					string regiaoUF = string.Format("R{0}", regraICMSInterestadual.Regiao == RegiaoICMSInterestadual.R1 ? "1" : "2");

					produtoICMS = produtosICMS.Where(x => x.Estado.Equals(regiaoUF) && x.CodEmpresa == empresa.Cod).FirstOrDefault();

					if (produtoICMS == null)
					{
						produtoICMS = produtosICMS.Where(x => x.Estado.Equals(Venda.Cliente.Estado) && x.CodEmpresa == 0).FirstOrDefault();

						if (produtoICMS == null)
						{
							produtoICMS = produtosICMS.Where(x => x.Estado.Equals(regiaoUF) && x.CodEmpresa == 0).FirstOrDefault();
						}
					}
				}
			}

			if (produtoICMS != null)
			{
				CST = produtoICMS.CST;

				CSOSN = produtoICMS.CSOSN;

				CFOP = produtoICMS.CFOP;

				percentualBaseCalculoICMS = produtoICMS.PercentualBaseCalculoICMS;

				aliquotaICMS = produtoICMS.AliquotaICMS;

				aliquotaICMSInterna = produtoICMS.AliquotaICMSInterna;

				mensagemICMS = produtoICMS.Mensagem ?? string.Empty;

				// The product's MVA is taken only when the nature does not generate a rate
				// differential.
				if (Venda.NaturezaOperacao.GeraDiferencialAliquota == false)
					MVA = produtoICMS.MVA;

				aliquotaICMSDiferido = produtoICMS.AliquotaICMSDiferido;
				aliquotaICMSFCP = produtoICMS.AliquotaICMSFCP;

				if (string.IsNullOrEmpty(produtoICMS.CodigoBeneficioFiscal) == false)
					codigoBeneficioFiscal = produtoICMS.CodigoBeneficioFiscal;

			}

			// Out of state, the rate always comes from the interstate rule by client person type,
			// even if a row was found. Import origins 1, 2, 3 and 8 use the rule's import rates by
			// contributor status.
			if (DentroUF(empresa) == false)
			{
				if (Venda.Cliente.TipoPessoa == TipoPessoa.Fisica)
					aliquotaICMS = regraICMSInterestadual.AliquotaICMSPessoaFisica;
				else
					aliquotaICMS = regraICMSInterestadual.AliquotaICMSPessoaJuridica;

				if (produto.Origem == OrigemProduto._1 || produto.Origem == OrigemProduto._2 || produto.Origem == OrigemProduto._3 || produto.Origem == OrigemProduto._8)
				{
					if (Venda.Cliente.ContribuinteICMS == true)
						aliquotaICMS = regraICMSInterestadual.AliquotaICMSDiferenciadaImportacaoContribuinte;
					else
						aliquotaICMS = regraICMSInterestadual.AliquotaICMSDiferenciadaImportadaoNaoContribuinte;
				}
			}
		}

		/// <summary>
		/// Returns the rule set on the item when it has a code, or null if that code is absent.
		/// Otherwise it filters the candidates and then narrows them step by step, each step
		/// keeping only specific matches when at least one exists. The first rule left wins.
		/// </summary>
		private RegraICMS RetornaRegraICMS(Empresa empresa, ItemVenda itemVenda, Produto produto, RegraICMSInterestadual regraICMSInterestadual, string CFOPInicial)
		{
			RegraICMS regraICMS = null;

			IEnumerable<RegraICMS> regrasICMS = Venda.RegrasICMS.Select(r => r);

			if (itemVenda.CodRegraICMSInformada > 0)
			{
				regraICMS = Venda.RegrasICMS.Find(x => x.Cod == itemVenda.CodRegraICMSInformada);
			}
			else
			{
				Regiao regiaoEstadoCliente = Evvavex.Util.EnumHelper.RetornaEnum<Regiao>(Venda.Cliente.Estado);

				// Mirrors ValorPauta: only out-of-state sales below pauta may use rules flagged
				// for below-pauta prices.
				var precoAbaixoPauta = !DentroUF(empresa) && produto.PrecoPauta > itemVenda.ValorUnitario;

				// Zero codes and empty CFOP, NCM or CEST act as wildcards. NCM and CEST match by
				// prefix.
				regrasICMS = regrasICMS.Where(r => (r.CodEmpresa == 0 || r.CodEmpresa == empresa.Cod) && (r.CodNaturezaOperacao == 0 || r.CodNaturezaOperacao == Venda.NaturezaOperacao.Cod) && (r.CodCliente == 0 || r.CodCliente == Venda.Cliente.Cod) && (r.CodProduto == 0 || r.CodProduto == itemVenda.CodProduto) && (r.CFOP == string.Empty || r.CFOP.Equals(CFOPInicial)) && (r.CodClienteAtividadeFiscal == 0 || r.CodClienteAtividadeFiscal == Venda.Cliente.CodClienteAtividadeFiscal) && (r.CodProdutoCategoriaFiscal == 0 || r.CodProdutoCategoriaFiscal == produto.CodProdutoCategoriaFiscal) && (r.RegimeCliente == 0 || r.RegimeCliente == Venda.Cliente.Regime) && (r.NCM == string.Empty || produto.NCM.StartsWith(r.NCM)) && (r.CEST == string.Empty || produto.CEST.StartsWith(r.CEST)) && (r.OrigemProduto == OrigemProduto._99 || r.OrigemProduto == produto.Origem));

				// In-state rules must have no region, the internal marker, or text containing "I"
				// once the sequence "PI" is removed.
				if (DentroUF(empresa))
					regrasICMS = regrasICMS.Where(x => x.Regiao == Regiao.Nenhum.ToString() || x.Regiao == string.Empty || x.Regiao == Regiao.Interno.ToString() || x.Regiao.Replace("PI", "").Contains("I") || x.Regiao == "I");
				else
				{
					// Out-of-state rules must have no region, the interstate region code or the
					// client's state code.
					if (regraICMSInterestadual.Regiao == RegiaoICMSInterestadual.R1)
						regrasICMS = regrasICMS.Where(x => x.Regiao == Regiao.Nenhum.ToString() || x.Regiao == string.Empty || x.Regiao.Contains(Regiao.R1.ToString()) || x.Regiao.Contains(regiaoEstadoCliente.ToString()));
					else
						regrasICMS = regrasICMS.Where(x => x.Regiao == Regiao.Nenhum.ToString() || x.Regiao == string.Empty || x.Regiao.Contains(Regiao.R2.ToString()) || x.Regiao.Contains(regiaoEstadoCliente.ToString()));
				}

				if (Venda.Cliente.TipoPessoa == TipoPessoa.Juridica)
					regrasICMS = regrasICMS.Where(x => x.TipoPessoa == TipoPessoaRegraICMS.Ambos || x.TipoPessoa == TipoPessoaRegraICMS.Juridica);
				else
					regrasICMS = regrasICMS.Where(x => x.TipoPessoa == TipoPessoaRegraICMS.Ambos || x.TipoPessoa == TipoPessoaRegraICMS.Fisica);

				if (Venda.Cliente.ContribuinteICMS)
					regrasICMS = regrasICMS.Where(x => x.ContribuinteICMS == ContribuinteICMS.Ambos || x.ContribuinteICMS == ContribuinteICMS.ContribuinteICMS);
				else
					regrasICMS = regrasICMS.Where(x => x.ContribuinteICMS == ContribuinteICMS.Ambos || x.ContribuinteICMS == ContribuinteICMS.NaoContribuinteICMS);

				if (!string.IsNullOrEmpty(Venda.Cliente.InscricaoEstadual))
					regrasICMS = regrasICMS.Where(x => x.TipoInscricaoEstadual == TipoInscricaoEstadual.Ambos || x.TipoInscricaoEstadual == TipoInscricaoEstadual.Com_IE);
				else
					regrasICMS = regrasICMS.Where(x => x.TipoInscricaoEstadual == TipoInscricaoEstadual.Ambos || x.TipoInscricaoEstadual == TipoInscricaoEstadual.Sem_IE);

				if (precoAbaixoPauta == false)
					regrasICMS = regrasICMS.Where(x => x.PrecoAbaixoPauta == false);

				// Materialized into a list so the narrowing steps can remove entries with
				// RemoveAll.
				var regrasICMSEncontrado = regrasICMS.ToList();

				if (regrasICMSEncontrado != null && regrasICMSEncontrado.Count > 0)
				{
					// Tratativa separada para dar Prioridades nos codigos de regras mais afunilados
					if (regrasICMSEncontrado.Where(x => x.CodEmpresa == empresa.Cod).Any())
						regrasICMSEncontrado.RemoveAll(x => !(x.CodEmpresa == empresa.Cod));

					if (regrasICMSEncontrado.Where(x => x.CodNaturezaOperacao == Venda.NaturezaOperacao.Cod).Any())
						regrasICMSEncontrado.RemoveAll(x => !(x.CodNaturezaOperacao == Venda.NaturezaOperacao.Cod));

					if (regrasICMSEncontrado.Where(x => x.CodCliente == Venda.Cliente.Cod).Any())
						regrasICMSEncontrado.RemoveAll(x => !(x.CodCliente == Venda.Cliente.Cod));

					if (regrasICMSEncontrado.Where(x => x.CFOP.Equals(CFOPInicial)).Any())
						regrasICMSEncontrado.RemoveAll(x => !x.CFOP.Equals(CFOPInicial));

					// A client with a state registration prefers rules requiring one. Otherwise
					// rules for clients without one are preferred.
					if (!string.IsNullOrEmpty(Venda.Cliente.InscricaoEstadual) && regrasICMSEncontrado.Where(x => x.TipoInscricaoEstadual == TipoInscricaoEstadual.Com_IE).Any())
					{
						regrasICMSEncontrado.RemoveAll(x => !(x.TipoInscricaoEstadual == TipoInscricaoEstadual.Com_IE));
					}
					else if (regrasICMSEncontrado.Where(x => x.TipoInscricaoEstadual == TipoInscricaoEstadual.Sem_IE).Any())
					{
						regrasICMSEncontrado.RemoveAll(x => !(x.TipoInscricaoEstadual == TipoInscricaoEstadual.Sem_IE));
					}

					if (regrasICMSEncontrado.Where(x => x.CodClienteAtividadeFiscal == Venda.Cliente.CodClienteAtividadeFiscal).Any())
						regrasICMSEncontrado.RemoveAll(x => !(x.CodClienteAtividadeFiscal == Venda.Cliente.CodClienteAtividadeFiscal));

					if (regrasICMSEncontrado.Where(x => x.RegimeCliente == Venda.Cliente.Regime).Any())
						regrasICMSEncontrado.RemoveAll(x => !(x.RegimeCliente == Venda.Cliente.Regime));

					if (Venda.Cliente.TipoPessoa == TipoPessoa.Juridica && regrasICMSEncontrado.Where(x => x.TipoPessoa == TipoPessoaRegraICMS.Juridica).Any())
					{
						regrasICMSEncontrado.RemoveAll(x => x.TipoPessoa == TipoPessoaRegraICMS.Fisica);
					}
					else if (regrasICMSEncontrado.Where(x => x.TipoPessoa == TipoPessoaRegraICMS.Fisica).Any())
					{
						regrasICMSEncontrado.RemoveAll(x => x.TipoPessoa == TipoPessoaRegraICMS.Juridica);
					}

					// In-state, rules with an internal region marker win over region-less ones.
					if (DentroUF(empresa))
					{
						if (regrasICMSEncontrado.Where(x => (x.Regiao == Regiao.Interno.ToString() || x.Regiao.Replace("PI", "").Contains("I") || x.Regiao == "I")).Any())
							regrasICMSEncontrado.RemoveAll(x => !(x.Regiao.Replace("PI", "").Contains("I")));
					}
					else
					{
						// Out of state, rules marked exactly "I" are dropped. Then rules naming
						// the client's state are preferred, and then those with the interstate
						// region.
						if (regrasICMSEncontrado.Where(x => x.Regiao == Regiao.Interno.ToString() || x.Regiao.Equals("I")).Any())
							regrasICMSEncontrado.RemoveAll(x => x.Regiao.Equals("I"));

						if (regrasICMSEncontrado.Where(x => x.Regiao.Contains(regiaoEstadoCliente.ToString())).Any())
							regrasICMSEncontrado.RemoveAll(x => !x.Regiao.Contains(regiaoEstadoCliente.ToString()));

						if (regraICMSInterestadual.Regiao == RegiaoICMSInterestadual.R1)
						{
							if (regrasICMSEncontrado.Where(x => x.Regiao.Contains(Regiao.R1.ToString())).Any())
								regrasICMSEncontrado.RemoveAll(x => !x.Regiao.Contains(Regiao.R1.ToString()));
						}
						else
						{
							if (regrasICMSEncontrado.Where(x => x.Regiao.Contains(Regiao.R2.ToString())).Any())
								regrasICMSEncontrado.RemoveAll(x => !x.Regiao.Contains(Regiao.R2.ToString()));
						}
					}

					if (regrasICMSEncontrado.Where(x => x.CodProduto == itemVenda.CodProduto).Any())
						regrasICMSEncontrado.RemoveAll(x => !(x.CodProduto == itemVenda.CodProduto));

					// Narrows from the 8-digit NCM down to 1 digit. After a longer prefix matches,
					// the shorter prefixes no longer match any remaining rule, so the longest
					// match wins.
					for (int i = 0; i <= 7; i++)
					{
						if (produto.NCM.Length >= (8 - i))
						{
							string ncmProduto = produto.NCM.Substring(0, 8 - i);

							if (regrasICMSEncontrado.Where(x => x.NCM.Equals(ncmProduto)).Any())
								regrasICMSEncontrado.RemoveAll(x => !x.NCM.Equals(ncmProduto));
						}
					}

					// Same longest-prefix narrowing for CEST, from 7 digits down to 1.
					for (int i = 0; i <= 6; i++)
					{
						if (produto.CEST.Length >= (7 - i))
						{
							string cestProduto = produto.CEST.Substring(0, 7 - i);

							if (regrasICMSEncontrado.Where(x => x.CEST.Equals(cestProduto)).Any())
								regrasICMSEncontrado.RemoveAll(x => !x.CEST.Equals(cestProduto));
						}
					}

					if (regrasICMSEncontrado.Where(x => x.OrigemProduto == produto.Origem).Any())
						regrasICMSEncontrado.RemoveAll(x => !(x.OrigemProduto == produto.Origem));

					if (regrasICMSEncontrado.Where(x => x.CodProdutoCategoriaFiscal == produto.CodProdutoCategoriaFiscal).Any())
						regrasICMSEncontrado.RemoveAll(x => !(x.CodProdutoCategoriaFiscal == produto.CodProdutoCategoriaFiscal));

					if (Venda.Cliente.ContribuinteICMS && regrasICMSEncontrado.Where(x => x.ContribuinteICMS == ContribuinteICMS.ContribuinteICMS).Any())
					{
						regrasICMSEncontrado.RemoveAll(x => !(x.ContribuinteICMS == ContribuinteICMS.ContribuinteICMS));
					}
					else if (regrasICMSEncontrado.Where(x => x.ContribuinteICMS == ContribuinteICMS.NaoContribuinteICMS).Any())
					{
						regrasICMSEncontrado.RemoveAll(x => !(x.ContribuinteICMS == ContribuinteICMS.NaoContribuinteICMS));
					}

					// When still present, rules flagged for below-pauta prices win over the
					// others.
					if (regrasICMSEncontrado.Where(x => x.PrecoAbaixoPauta == true).Any())
					{
						regrasICMSEncontrado.RemoveAll(x => !x.PrecoAbaixoPauta);
					}

					if (regrasICMSEncontrado.Count > 0)
						regraICMS = regrasICMSEncontrado.First();
				}
			}

			return regraICMS;
		}

		/// <summary>
		/// Selects a PIS/COFINS rule like RetornaRegraICMS, without region, registration,
		/// contributor or CEST steps. It matches on the CFOP passed in and uses the first survivor.
		/// </summary>
		private RegraPisCofins RetornaRegraPisCofins(Empresa empresa, Produto produto, ref ProdutoImposto produtoImposto, string cfopInicial)
		{
			RegraPisCofins regraPisCofins = null;

			int codProduto = produtoImposto.CodProduto;

			IEnumerable<RegraPisCofins> regrasPisCofins = Venda.RegrasPisCofins.Where(r => (r.CodEmpresa == 0 || r.CodEmpresa == empresa.Cod) && (r.CodNaturezaOperacao == 0 || r.CodNaturezaOperacao == Venda.NaturezaOperacao.Cod) && (r.CodCliente == 0 || r.CodCliente == Venda.Cliente.Cod) && (r.CodProduto == 0 || r.CodProduto == codProduto) && (r.CodClienteAtividadeFiscal == 0 || r.CodClienteAtividadeFiscal == Venda.Cliente.CodClienteAtividadeFiscal) && (r.CodProdutoCategoriaFiscal == 0 || r.CodProdutoCategoriaFiscal == produto.CodProdutoCategoriaFiscal) && (r.RegimeCliente == 0 || r.RegimeCliente == Venda.Cliente.Regime) && (r.NCM == string.Empty || produto.NCM.StartsWith(r.NCM)) && (r.CFOP == string.Empty || r.CFOP.Equals(cfopInicial)));

			if (Venda.Cliente.TipoPessoa == TipoPessoa.Juridica)
				regrasPisCofins = regrasPisCofins.Where(x => x.TipoPessoa == TipoPessoaRegraICMS.Ambos || x.TipoPessoa == TipoPessoaRegraICMS.Juridica);
			else
				regrasPisCofins = regrasPisCofins.Where(x => x.TipoPessoa == TipoPessoaRegraICMS.Ambos || x.TipoPessoa == TipoPessoaRegraICMS.Fisica);

			var regrasPisCofinsEncontrado = regrasPisCofins.ToList();

			if (regrasPisCofinsEncontrado != null && regrasPisCofinsEncontrado.Count > 0)
			{
				// Tratativa separada para dar Prioridades nos codigos de regras mais afunilados
				if (regrasPisCofinsEncontrado.Where(x => x.CodEmpresa == empresa.Cod).Any())
					regrasPisCofinsEncontrado.RemoveAll(x => !(x.CodEmpresa == empresa.Cod));

				if (regrasPisCofinsEncontrado.Where(x => x.CodNaturezaOperacao == Venda.NaturezaOperacao.Cod).Any())
					regrasPisCofinsEncontrado.RemoveAll(x => !(x.CodNaturezaOperacao == Venda.NaturezaOperacao.Cod));

				if (regrasPisCofinsEncontrado.Where(x => x.CodCliente == Venda.Cliente.Cod).Any())
					regrasPisCofinsEncontrado.RemoveAll(x => !(x.CodCliente == Venda.Cliente.Cod));

				if (regrasPisCofinsEncontrado.Where(x => x.CodClienteAtividadeFiscal == Venda.Cliente.CodClienteAtividadeFiscal).Any())
					regrasPisCofinsEncontrado.RemoveAll(x => !(x.CodClienteAtividadeFiscal == Venda.Cliente.CodClienteAtividadeFiscal));

				if (regrasPisCofinsEncontrado.Where(x => x.RegimeCliente == Venda.Cliente.Regime).Any())
					regrasPisCofinsEncontrado.RemoveAll(x => !(x.RegimeCliente == Venda.Cliente.Regime));

				if (regrasPisCofinsEncontrado.Where(x => x.CFOP.Equals(cfopInicial)).Any())
					regrasPisCofinsEncontrado.RemoveAll(x => !x.CFOP.Equals(cfopInicial));

				if (Venda.Cliente.TipoPessoa == TipoPessoa.Juridica && regrasPisCofinsEncontrado.Where(x => x.TipoPessoa == TipoPessoaRegraICMS.Juridica).Any())
				{
					regrasPisCofinsEncontrado.RemoveAll(x => !(x.TipoPessoa == TipoPessoaRegraICMS.Juridica));
				}
				else if (regrasPisCofinsEncontrado.Where(x => x.TipoPessoa == TipoPessoaRegraICMS.Fisica).Any())
				{
					regrasPisCofinsEncontrado.RemoveAll(x => !(x.TipoPessoa == TipoPessoaRegraICMS.Fisica));
				}

				if (regrasPisCofinsEncontrado.Where(x => x.CodProduto == codProduto).Any())
					regrasPisCofinsEncontrado.RemoveAll(x => !(x.CodProduto == codProduto));

				// Longest NCM prefix wins, as in the ICMS rule search.
				for (int i = 0; i <= 7; i++)
				{
					if (produto.NCM.Length >= (8 - i))
					{
						string ncmProduto = produto.NCM.Substring(0, 8 - i);

						if (regrasPisCofinsEncontrado.Where(x => x.NCM.Equals(ncmProduto)).Any())
							regrasPisCofinsEncontrado.RemoveAll(x => !x.NCM.Equals(ncmProduto));
					}
				}

				if (regrasPisCofinsEncontrado.Where(x => x.CodProdutoCategoriaFiscal == produto.CodProdutoCategoriaFiscal).Any())
					regrasPisCofinsEncontrado.RemoveAll(x => !(x.CodProdutoCategoriaFiscal == produto.CodProdutoCategoriaFiscal));

				if (regrasPisCofinsEncontrado.Count > 0)
					regraPisCofins = regrasPisCofinsEncontrado.First();
			}

			return regraPisCofins;
		}

		/// <summary>
		/// The CST comes from the nature of operation or the product by operation type, and a
		/// matched rule replaces it. Rates come from the product, then the company, and a rule
		/// overrides them with positive values. PIS and COFINS each get a base built from the item
		/// values already on produtoImposto.
		/// </summary>
		private void CalcularPisCofins(Empresa empresa, Produto produto, ref ProdutoImposto produtoImposto, string cfopInicial)
		{
			#region Variaveis

			string temp_CST_Pis = Venda.NaturezaOperacao.CSTPis;

			if (temp_CST_Pis.Equals("0"))
				temp_CST_Pis = string.Empty;

			string temp_CST_Cofins = Venda.NaturezaOperacao.CSTCofins;

			if (temp_CST_Cofins.Equals("0"))
				temp_CST_Cofins = string.Empty;

			decimal temp_PISCOFINS_aliquota_pis = 0;
			decimal temp_PISCOFINS_base_pis = 0;
			decimal temp_PISCOFINS_valor_pis = 0;

			decimal temp_PISCOFINS_aliquota_cofins = 0;
			decimal temp_PISCOFINS_base_cofins = 0;
			decimal temp_PISCOFINS_valor_cofins = 0;

			bool PISCOFINS_pis_tributado = Venda.NaturezaOperacao.TributadoPis;

			bool PISCOFINS_cofins_tributado = Venda.NaturezaOperacao.TributadoCofins;

			CodigoContribuicaoSocial codigoContribuicaoSocial = Venda.NaturezaOperacao.CodigoContribuicaoSocial;

			string PISCOFINS_natureza_receita = Venda.NaturezaOperacao.NaturezaReceitaPisCofins;

			decimal PISCOFINS_base_calculo_credito = Venda.NaturezaOperacao.BaseCalculoCreditoPisCofins;

			TipoCreditoPisCofins PISCOFINS_tipo_credito = Venda.NaturezaOperacao.TipoCreditoPisCofins;

			bool usarRegrasPisCofins_Alteradas_PorCalculo = false;

			int codigoRegraPisCofins = 0;

			bool PISCOFINS_pis_tributado_regra = false;

			bool PISCOFINS_cofins_tributado_regra = false;

			bool PISCOFINS_deven_utiliza_lucro_base_calculo = false;

			bool PISCOFINS_diminuir_valor_icms_base_pis = false;

			bool PISCOFINS_diminuir_valor_st_base_pis = false;

			decimal PISCOFINS_aliquota_reducaoBaseCalculo = 0;

			string PISCOFINS_mensagem = string.Empty;

			#endregion

			#region Alimenta CST do Pis

			// Dados Padrões
			if (string.IsNullOrEmpty(temp_CST_Pis))
			{
				if (Venda.NaturezaOperacao.Tipo == TipoNaturezaOperacao.Saida)
					temp_CST_Pis = produto.CSTPISSaida;
				else
					temp_CST_Pis = produto.CSTPISEntrada;
			}

			if (string.IsNullOrEmpty(temp_CST_Cofins))
			{
				if (Venda.NaturezaOperacao.Tipo == TipoNaturezaOperacao.Saida)
					temp_CST_Cofins = produto.CSTCofinsSaida;
				else
					temp_CST_Cofins = produto.CSTCofinsEntrada;
			}

			// For one portal client code, companies 1 and 10 report CST 01 as 02 and force the
			// taxed path. Other companies report 01 and 02 as 04.
			if (Venda.CodigoClientePortal == 1813)
			{
				// Matriz
				if (empresa.Cod == 1 || empresa.Cod == 10)
				{
					// 01 > 02
					if (temp_CST_Pis.Equals("01"))
					{
						temp_CST_Pis = "02";
						usarRegrasPisCofins_Alteradas_PorCalculo = true;
					}

					if (temp_CST_Cofins.Equals("01"))
					{
						temp_CST_Cofins = "02";
						usarRegrasPisCofins_Alteradas_PorCalculo = true;
					}
				}
				else
				{
					// 01 e 02 > 04
					if (temp_CST_Pis.Equals("01") || temp_CST_Pis.Equals("02"))
					{
						temp_CST_Pis = "04";
						PISCOFINS_cofins_tributado = false;
					}

					if (temp_CST_Cofins.Equals("01") || temp_CST_Cofins.Equals("02"))
					{
						temp_CST_Cofins = "04";
						PISCOFINS_cofins_tributado = false;
					}
				}
			}

			// Nature-of-operation values that are zero or unset fall back to the product's revenue
			// nature, credit base, credit type and contribution code.
			if (Evvavex.Util.ConversorHelper.Int(PISCOFINS_natureza_receita) == 0)
				PISCOFINS_natureza_receita = produto.NaturezaReceitaPisCofins;

			if (PISCOFINS_base_calculo_credito == 0)
				PISCOFINS_base_calculo_credito = produto.BaseCalculoCreditoPisCofins;

			if (PISCOFINS_tipo_credito == TipoCreditoPisCofins.NaoInformado_SegueProduto)
				PISCOFINS_tipo_credito = produto.TipoCreditoPisCofins;

			if (codigoContribuicaoSocial == CodigoContribuicaoSocial.NaoInformado_SegueProduto)
				codigoContribuicaoSocial = produto.CodigoContribuicaoSocial;

			// Alíquotas padrão do produto ou, quando não informadas, da empresa; uma regra PIS/COFINS pode sobrepô-las
			temp_PISCOFINS_aliquota_pis = produto.AliquotaPis;

			if (temp_PISCOFINS_aliquota_pis == 0)
				temp_PISCOFINS_aliquota_pis = empresa.AliquotaPIS;

			temp_PISCOFINS_aliquota_cofins = produto.AliquotaCofins;

			if (temp_PISCOFINS_aliquota_cofins == 0)
				temp_PISCOFINS_aliquota_cofins = empresa.AliquotaCofins;

			// Recupera regra PIS/COFINS para efetuar o cruzamento de informações com as regras CST
			RegraPisCofins regraPisCofins = this.RetornaRegraPisCofins(empresa, produto, ref produtoImposto, cfopInicial);
			// A matched rule replaces the CSTs and credit data unconditionally. The rates are
			// replaced only when positive.
			if (regraPisCofins != null)
			{
				temp_CST_Pis = regraPisCofins.CSTPis;

				temp_CST_Cofins = regraPisCofins.CSTCofins;

				if (regraPisCofins.AliquotaPis > 0)
					temp_PISCOFINS_aliquota_pis = regraPisCofins.AliquotaPis;

				if (regraPisCofins.AliquotaCofins > 0)
					temp_PISCOFINS_aliquota_cofins = regraPisCofins.AliquotaCofins;

				if (regraPisCofins.Pis == TipoPisCofins.Tributado)
					PISCOFINS_pis_tributado_regra = true;
				else
					PISCOFINS_pis_tributado_regra = false;

				if (regraPisCofins.Cofins == TipoPisCofins.Tributado)
					PISCOFINS_cofins_tributado_regra = true;
				else
					PISCOFINS_cofins_tributado_regra = false;

				codigoRegraPisCofins = regraPisCofins.Cod;

				PISCOFINS_tipo_credito = regraPisCofins.TipoCreditoPisCofins;

				codigoContribuicaoSocial = regraPisCofins.CodigoContribuicaoSocial;

				PISCOFINS_natureza_receita = regraPisCofins.NaturezaReceitaPisCofins;

				PISCOFINS_base_calculo_credito = regraPisCofins.BaseCalculoCreditoPisCofins;

				PISCOFINS_deven_utiliza_lucro_base_calculo = regraPisCofins.UtilizarLucroBaseCalculoPisCofins;

				PISCOFINS_diminuir_valor_icms_base_pis = regraPisCofins.DiminuirValorICMBasePisCofins;

				PISCOFINS_diminuir_valor_st_base_pis = regraPisCofins.DiminuirValorSTBasePisCofins;

				PISCOFINS_aliquota_reducaoBaseCalculo = regraPisCofins.PercentualReducaoBaseCalculoPisCofins;

				if (PISCOFINS_mensagem.Contains(regraPisCofins.Mensagem) == false)
					PISCOFINS_mensagem = PISCOFINS_mensagem + (string.IsNullOrEmpty(PISCOFINS_mensagem) ? "" : " ") + regraPisCofins.Mensagem;

				PISCOFINS_mensagem = regraPisCofins.Mensagem;
			}

			// Valida e reseta aliquotas se o CST for referente ao calculo de aliquota 0 (zero)
			if (!string.IsNullOrWhiteSpace(temp_CST_Pis) && CST_PISCOFINSHelper.RetornaCSTPisCofinsIsentos(temp_CST_Pis, temp_PISCOFINS_aliquota_pis))
			{
				// The helper decides from CST and rate whether the contribution is zero-rated.
				// When it is, rate, base and value are all cleared.
				temp_PISCOFINS_valor_pis = 0;
				temp_PISCOFINS_base_pis = 0;
				temp_PISCOFINS_aliquota_pis = 0;
			}
			else if (produto.PisCofins > 0 || usarRegrasPisCofins_Alteradas_PorCalculo || PISCOFINS_pis_tributado_regra)
			{
				// Tributado
				if ((PISCOFINS_pis_tributado == true || PISCOFINS_pis_tributado_regra == true) && (temp_CST_Pis.Equals("05") == false))
				{
					// Profit-based base: item value minus quantity times average cost. Example:
					// 1000 minus 10 × 70 gives 300, and a negative result becomes zero.
					if (PISCOFINS_deven_utiliza_lucro_base_calculo == true)
					{
						decimal custoMedio = produto.ProdutoCusto.Where(x => x.CodEmpresa == empresa.Cod || x.CodEmpresa == 0).OrderByDescending(x => x.CodEmpresa).Select(x => x.CustoMedio).FirstOrDefault();

						temp_PISCOFINS_base_pis = produtoImposto.ValorTotal_Desconto_Acrecimo - (produtoImposto.QuantidadeLiquida * custoMedio);

						if (temp_PISCOFINS_base_pis < 0)
							temp_PISCOFINS_base_pis = 0;
					}
					else
					{
						temp_PISCOFINS_base_pis = produtoImposto.ValorTotal_Desconto_Acrecimo;
					}

					// Regra caso possua valores a serem deduzidos da base de calculo PIS / COFINS
					if (temp_PISCOFINS_base_pis > 0 && produtoImposto.ValorAbatimento > 0)
						temp_PISCOFINS_base_pis = temp_PISCOFINS_base_pis - produtoImposto.ValorAbatimento;

					// Caso a empresa estiver configurado, inclui os valores de frete na base de calculo
					if (empresa.IncluirFreteBaseCalculoPisCofins == true)
						temp_PISCOFINS_base_pis += produtoImposto.ValorFrete;

					// Caso a empresa estiver configurado, inclui os valores de IPI na base de calculo
					if (empresa.IncluirIPIBaseCalculoPisCofins == true)
						temp_PISCOFINS_base_pis += produtoImposto.ValorIPI;

					// Caso a empresa estiver configurado, inclui os valores de Despesas Acessórias na base de calculo
					if (empresa.IncluirDespesasAcessoriasBaseCalculoPISCofins == true)
						temp_PISCOFINS_base_pis += produtoImposto.ValorDespesasAcessorias;

					// Caso a empresa estiver configurado diminuir icms valor da base de calculo
					if (PISCOFINS_diminuir_valor_icms_base_pis || (empresa.DiminuirValorICMSBaseCalculoPisCofinsEntrada == true && Venda.NaturezaOperacao.Tipo == 0) || (empresa.DiminuirValorICMSBaseCalculoPisCofinsSaida == true && Venda.NaturezaOperacao.Tipo == TipoNaturezaOperacao.Saida) || (empresa.DiminuirValorICMSBaseCalculoPisCofinsEntrada == true && Venda.NaturezaOperacao.Tipo == TipoNaturezaOperacao.Saida && Venda.NaturezaOperacao.FinalidadeNFe == FinalidadeNF.NFedeDevolucaoRetorno) || (empresa.DiminuirValorICMSBaseCalculoPisCofinsSaida == true && Venda.NaturezaOperacao.Tipo == 0 && Venda.NaturezaOperacao.FinalidadeNFe == FinalidadeNF.NFedeDevolucaoRetorno))
						temp_PISCOFINS_base_pis -= produtoImposto.ValorICMS;

					// Caso a regra estiver marcada para diminuir, diminui o valor do ICMS ST da BC do PIS/COFINS.
					if (PISCOFINS_diminuir_valor_st_base_pis)
						temp_PISCOFINS_base_pis -= produtoImposto.ValorICMSST;

					// Se a empresa estiver configurada, diminui o valor do FCP para o calculo do PIS / COFINS na saida
					if (empresa.DiminuirFCPIcmsBaseCalculoPisCofinsSaida && Venda.NaturezaOperacao.Tipo == TipoNaturezaOperacao.Saida)
						temp_PISCOFINS_base_pis -= produtoImposto.ValorICMSFCP;

					// Clamped before the reduction percentage, so subtracting ICMS, ST or FCP
					// never produces a negative base.
					if (temp_PISCOFINS_base_pis < 0)
						temp_PISCOFINS_base_pis = 0;

					// Se deve subtrair valores da base de calculos (Simples Nacional)
					if (PISCOFINS_aliquota_reducaoBaseCalculo > 0)
						temp_PISCOFINS_base_pis -= temp_PISCOFINS_base_pis * PISCOFINS_aliquota_reducaoBaseCalculo / 100;

					// Example: base 1000, minus a 72 deduction, plus 100 freight, minus 180 ICMS
					// gives 848. A 20 percent reduction brings it to 678.40, and at 1.65 percent
					// the PIS is about 11.19, rounded only when stored.
					temp_PISCOFINS_valor_pis = temp_PISCOFINS_base_pis * temp_PISCOFINS_aliquota_pis / 100;
				}
			}

			// Valida e reseta aliquotas se o CST for referente ao calculo de aliquota 0 (zero)
			if (!string.IsNullOrWhiteSpace(temp_CST_Cofins) && CST_PISCOFINSHelper.RetornaCSTPisCofinsIsentos(temp_CST_Cofins, temp_PISCOFINS_aliquota_cofins))
			{
				temp_PISCOFINS_valor_cofins = 0;
				temp_PISCOFINS_base_cofins = 0;
				temp_PISCOFINS_aliquota_cofins = 0;
			}
			else if (produto.PisCofins > 0 || usarRegrasPisCofins_Alteradas_PorCalculo || PISCOFINS_cofins_tributado_regra)
			{
				// Tributado
				if ((PISCOFINS_cofins_tributado == true || PISCOFINS_cofins_tributado_regra == true) && (temp_CST_Cofins.Equals("05") == false))
				{
					// COFINS repeats the PIS steps with its own CST, rate and taxed flags.
					if (PISCOFINS_deven_utiliza_lucro_base_calculo == true)
					{
						decimal custoMedio = produto.ProdutoCusto.Where(x => x.CodEmpresa == empresa.Cod || x.CodEmpresa == 0).OrderByDescending(x => x.CodEmpresa).Select(x => x.CustoMedio).FirstOrDefault();

						temp_PISCOFINS_base_cofins = produtoImposto.ValorTotal_Desconto_Acrecimo - (produtoImposto.QuantidadeLiquida * custoMedio);

						if (temp_PISCOFINS_base_cofins < 0)
							temp_PISCOFINS_base_cofins = 0;
					}
					else
					{
						temp_PISCOFINS_base_cofins = produtoImposto.ValorTotal_Desconto_Acrecimo;
					}

					// Regra caso possua valores a serem deduzidos da base de calculo PIS / COFINS
					if (temp_PISCOFINS_base_cofins > 0 && produtoImposto.ValorAbatimento > 0)
						temp_PISCOFINS_base_cofins = temp_PISCOFINS_base_cofins - produtoImposto.ValorAbatimento;

					// Caso a empresa estiver configurado, inclui os valores de frete na base de calculo
					if (empresa.IncluirFreteBaseCalculoPisCofins == true)
						temp_PISCOFINS_base_cofins += produtoImposto.ValorFrete;

					// Caso a empresa estiver configurado, inclui os valores de IPI na base de calculo
					if (empresa.IncluirIPIBaseCalculoPisCofins == true)
						temp_PISCOFINS_base_cofins += produtoImposto.ValorIPI;

					// Caso a empresa estiver configurado, inclui os valores de Despesas Acessórias na base de calculo
					if (empresa.IncluirDespesasAcessoriasBaseCalculoPISCofins == true)
						temp_PISCOFINS_base_cofins += produtoImposto.ValorDespesasAcessorias;

					// Caso a empresa estiver configurado diminuir icms valor da base de calculo
					if (PISCOFINS_diminuir_valor_icms_base_pis || (empresa.DiminuirValorICMSBaseCalculoPisCofinsEntrada == true && Venda.NaturezaOperacao.Tipo == 0) || (empresa.DiminuirValorICMSBaseCalculoPisCofinsSaida == true && Venda.NaturezaOperacao.Tipo == TipoNaturezaOperacao.Saida) || (empresa.DiminuirValorICMSBaseCalculoPisCofinsEntrada == true && Venda.NaturezaOperacao.Tipo == TipoNaturezaOperacao.Saida && Venda.NaturezaOperacao.FinalidadeNFe == FinalidadeNF.NFedeDevolucaoRetorno) || (empresa.DiminuirValorICMSBaseCalculoPisCofinsSaida == true && Venda.NaturezaOperacao.Tipo == 0 && Venda.NaturezaOperacao.FinalidadeNFe == FinalidadeNF.NFedeDevolucaoRetorno))
						temp_PISCOFINS_base_cofins -= produtoImposto.ValorICMS;

					// Caso a regra estiver marcada para diminuir, diminui o valor do ICMS ST da BC do PIS/COFINS.
					if (PISCOFINS_diminuir_valor_st_base_pis)
						temp_PISCOFINS_base_cofins -= produtoImposto.ValorICMSST;

					// Se a empresa estiver configurada, diminui o valor do FCP para o calculo do PIS / COFINS na saida
					if (empresa.DiminuirFCPIcmsBaseCalculoPisCofinsSaida && Venda.NaturezaOperacao.Tipo == TipoNaturezaOperacao.Saida)
						temp_PISCOFINS_base_cofins -= produtoImposto.ValorICMSFCP;

					if (temp_PISCOFINS_base_cofins < 0)
						temp_PISCOFINS_base_cofins = 0;

					// Se deve subtrair valores da base de calculos (Simples Nacional)
					if (PISCOFINS_aliquota_reducaoBaseCalculo > 0)
						temp_PISCOFINS_base_cofins -= temp_PISCOFINS_base_cofins * PISCOFINS_aliquota_reducaoBaseCalculo / 100;

					temp_PISCOFINS_valor_cofins = temp_PISCOFINS_base_cofins * temp_PISCOFINS_aliquota_cofins / 100;
				}
			}
			#endregion

			#region Alimento obj retorno

			// Bases and rates are stored unrounded, and only the PIS and COFINS values are rounded
			// to two places.
			produtoImposto.AliquotaPis = temp_PISCOFINS_aliquota_pis;
			produtoImposto.BaseCalculoPis = temp_PISCOFINS_base_pis;
			produtoImposto.ValorPis = Evvavex.Util.ConversorHelper.Round(temp_PISCOFINS_valor_pis, 2);
			produtoImposto.CSTPis = temp_CST_Pis;

			produtoImposto.AliquotaCofins = temp_PISCOFINS_aliquota_cofins;
			produtoImposto.BaseCalculoCofins = temp_PISCOFINS_base_cofins;
			produtoImposto.ValorCofins = Evvavex.Util.ConversorHelper.Round(temp_PISCOFINS_valor_cofins, 2);
			produtoImposto.CSTCofins = temp_CST_Cofins;

			produtoImposto.NaturezaReceitaPisCofins = PISCOFINS_natureza_receita;

			produtoImposto.BaseCalculoCreditoPisCofins = PISCOFINS_base_calculo_credito;

			produtoImposto.TipoCreditoPisCofins = PISCOFINS_tipo_credito;

			produtoImposto.CodigoContribuicaoSocial = codigoContribuicaoSocial;

			produtoImposto.MensagemPisCofins = PISCOFINS_mensagem;

			#endregion
		}

		/// <summary>
		/// Picks the retention rule by company, nature, client and longest NCM prefix, and uses the
		/// first survivor.
		/// </summary>
		private RegraPisCofinsRetencao RetornaRegraPisCofinsRetencao(Empresa empresa, Produto produto, ref ProdutoImposto produtoImposto)
		{
			RegraPisCofinsRetencao regraPisCofinsRetencao = null;

			int codProduto = produtoImposto.CodProduto;

			List<RegraPisCofinsRetencao> regrasPisCofinsRetencao = Venda.RegrasPisCofinsRetencao.Where(r => (r.CodEmpresa == 0 || r.CodEmpresa == empresa.Cod) && (r.CodCliente == 0 || r.CodCliente == Venda.Cliente.Cod) && (r.CodNaturezaOperacao == 0 || r.CodNaturezaOperacao == Venda.NaturezaOperacao.Cod) && (r.NCM == string.Empty || produto.NCM.StartsWith(r.NCM))).ToList();

			if (regrasPisCofinsRetencao != null && regrasPisCofinsRetencao.Count > 0)
			{
				if (regrasPisCofinsRetencao.Where(x => x.CodEmpresa == empresa.Cod).Any())
					regrasPisCofinsRetencao.RemoveAll(x => !(x.CodEmpresa == empresa.Cod));

				if (regrasPisCofinsRetencao.Where(x => x.CodNaturezaOperacao == Venda.NaturezaOperacao.Cod).Any())
					regrasPisCofinsRetencao.RemoveAll(x => !(x.CodNaturezaOperacao == Venda.NaturezaOperacao.Cod));

				if (regrasPisCofinsRetencao.Where(x => x.CodCliente == Venda.Cliente.Cod).Any())
					regrasPisCofinsRetencao.RemoveAll(x => !(x.CodCliente == Venda.Cliente.Cod));

				for (int i = 0; i <= 7; i++)
				{
					if (produto.NCM.Length >= (8 - i))
					{
						string ncmProduto = produto.NCM.Substring(0, 8 - i);

						if (regrasPisCofinsRetencao.Where(x => x.NCM.Equals(ncmProduto)).Any())
							regrasPisCofinsRetencao.RemoveAll(x => !x.NCM.Equals(ncmProduto));
					}
				}

				if (regrasPisCofinsRetencao.Count > 0)
					regraPisCofinsRetencao = regrasPisCofinsRetencao.First();
			}

			return regraPisCofinsRetencao;
		}

		/// <summary>
		/// Retention rates default to the company's, and a matched rule replaces them even with
		/// zero. Values are computed only when a rule matched or the nature requires withholding,
		/// yet the rates are stored either way.
		/// </summary>
		private void CalcularPisCofinsRetencao(Empresa empresa, Produto produto, ref ProdutoImposto produtoImposto)
		{
			#region Variaveis

			decimal temp_PISCOFINS_aliquotaRetencao_pis = empresa.AliquotaPISRetencao;
			decimal temp_PISCOFINS_valorRetencao_pis = 0;

			decimal temp_PISCOFINS_aliquotaRetencao_cofins = empresa.AliquotaCofinsRetencao;
			decimal temp_PISCOFINS_valorRetencao_cofins = 0;

			string mensagem = string.Empty;
			#endregion

			RegraPisCofinsRetencao regraPisCofinsRetencao = this.RetornaRegraPisCofinsRetencao(empresa, produto, ref produtoImposto);

			if (regraPisCofinsRetencao != null)
			{
				temp_PISCOFINS_aliquotaRetencao_pis = regraPisCofinsRetencao.AliquotaRetencaoPis;
				temp_PISCOFINS_aliquotaRetencao_cofins = regraPisCofinsRetencao.AliquotaRetencaoCofins;
				mensagem = regraPisCofinsRetencao.Mensagem;
			}

			if (regraPisCofinsRetencao != null || Venda.NaturezaOperacao.NFSeReterPisCofins)
			{
				// Caso a aliquota do retensão pis/cofins exista, calcula o valor da retenção
				if (temp_PISCOFINS_aliquotaRetencao_pis > 0)
					temp_PISCOFINS_valorRetencao_pis = Evvavex.Util.ConversorHelper.Round(produtoImposto.ValorTotal_Desconto_Acrecimo * temp_PISCOFINS_aliquotaRetencao_pis / 100, 2);

				if (temp_PISCOFINS_aliquotaRetencao_cofins > 0)
					temp_PISCOFINS_valorRetencao_cofins = Evvavex.Util.ConversorHelper.Round(produtoImposto.ValorTotal_Desconto_Acrecimo * temp_PISCOFINS_aliquotaRetencao_cofins / 100, 2);
			}
			produtoImposto.AliquotaPisRetencao = temp_PISCOFINS_aliquotaRetencao_pis;
			produtoImposto.ValorPisRetencao = temp_PISCOFINS_valorRetencao_pis;
			produtoImposto.AliquotaCofinsRetencao = temp_PISCOFINS_aliquotaRetencao_cofins;
			produtoImposto.ValorCofinsRetencao = temp_PISCOFINS_valorRetencao_cofins;
			produtoImposto.MensagemPisCofinsRetencao = mensagem;
		}

		/// <summary>
		/// An NCM qualifies when it is listed or starts with a listed entry. Because an NCM always
		/// starts with itself, the prefix test also covers exact matches.
		/// </summary>
		private bool VerificaNCMFundoReformaRS(List<string> ncmsFundoReformaRS, string ncm)
		{
			if (ncmsFundoReformaRS.Contains(ncm) == true)
			{
				return true;
			}
			else if (ncmsFundoReformaRS.Any(n => ncm.StartsWith(n)))
			{
				return true;
			}
			else
			{
				return false;
			}
		}

	}
}
