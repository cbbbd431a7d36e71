/*
 * Extends a sale line with every computed tax figure, so one object carries both the inputs
 * inherited from ItemVenda and the results: ICMS with its ST, FCP, DIFAL and effective variants,
 * IPI, PIS/Cofins and their retentions, ISSQN, IRRF, INSS, CSLL, rural contributions, the LEI
 * 12741 totals and the Fundo Reforma RS values. It has no logic, and every figure starts at zero,
 * null or the enum default until something writes it. Many setters are internal, which makes those
 * values read-only outside the assembly, while the rest stay public and callers can pre-fill or
 * overwrite them.
 */
namespace Jalritor.Impostos.Impostos
{
    public class ProdutoImposto : ItemVenda
    {
        #region CalculoEntradaSaida
        /// <summary>
        /// These are nullable, so an absent taxable quantity or unit price stays null and can be
        /// told apart from an explicit zero.
        /// </summary>
        public decimal? QuantidadeLiquidaTributavel { get; set; }
        public decimal? ValorUnitarioTributavel { get; set; } 
        #endregion

        #region ICMS
        /// <summary>
        /// CFOP has an internal setter, so code outside the assembly can read it but not set it,
        /// while CodigoBeneficioFiscal stays publicly writable.
        /// </summary>
        public string CFOP { get; internal set; }
        public string CodigoBeneficioFiscal { get; set; }
        #endregion

        #region ISSQN
        /// <summary>
        /// ISSQN keeps the normal and retained figures apart, each with its own base; the rate and
        /// both values have internal setters, while the bases and ValorOutrasDeducoesNFSe are
        /// public.
        /// </summary>
        public decimal AliquotaISSQN { get; internal set; }
        public decimal BaseCalculoISSQN { get; set; }
        public decimal ValorISSQN { get; internal set; }
        public decimal ValorISSQNRetido { get; internal set; }
        public decimal BaseCalculoISSQNRetido { get; set; }
        public decimal ValorOutrasDeducoesNFSe { get; set; }
        #endregion

        #region IRRF
        /// <summary>
        /// In the retained IRRF, INSS and CSLL groups, the rate and base are public but the
        /// retained value has an internal setter, so callers can supply a rate while only code
        /// inside the assembly can write the value.
        /// </summary>
        public decimal AliquotaIRRFRetido { get; set; }
        public decimal ValorIRRFRetido { get; internal set; }
        public decimal BaseCalculoIRRFRetido { get; set; }
        #endregion

        #region INSS
        public decimal AliquotaINSSRetido { get; set; }
        public decimal BaseCalculoINSS { get; set; }
        public decimal ValorINSSRetido { get; internal set; }
        #endregion

        #region CSLL
        public decimal AliquotaCSLLRetido { get; set; }
        public decimal ValorCSLLRetido { get; internal set; }
        #endregion

        #region IPI
        /// <summary>
        /// All four IPI members have internal setters, so the whole group is read-only outside the
        /// assembly.
        /// </summary>
        public decimal AliquotaIPI { get; internal set; }
        public decimal BaseCalculoIPI { get; internal set; }
        public decimal ValorIPI { get; internal set; }
        public string CSTIPI { get; internal set; }
        #endregion

        #region ICMS
        /// <summary>
        /// CST and CSOSN are both stored, and nothing here requires that only one of them is
        /// filled.
        /// </summary>
        public string CST { get; internal set; }
        public string CSOSN { get; internal set; }
        public string MensagemICMS { get; set; }
        /// <summary>
        /// The ICMS and ICMS ST rate, base and value members have internal setters, while MVA and
        /// the SN, deferred and exempted figures below are public.
        /// </summary>
        public decimal AliquotaICMS { get; internal set; }
        public decimal BaseCalculoICMS { get; internal set; }
        public decimal ValorICMS { get; internal set; }
        public decimal ValorIsentoICMS { get; internal set; }
        public decimal ValorOutrasICMS { get; internal set; }
        public decimal AliquotaICMSST { get; internal set; }
        public decimal BaseCalculoICMSST { get; internal set; }
        public decimal ValorICMSST { get; internal set; }
        public decimal MVA { get; set; }
        public decimal BaseCalculoICMSSN { get; set; }
        public decimal AliquotaICMSSN { get; set; }
        public decimal ValorICMSSN { get; set; }
        public decimal AliquotaICMSDiferido { get; set; }
        public decimal ValorICMSDiferido { get; set; }
        public decimal BaseCalculoICMSDesonerado { get; set; }
        public decimal ValorICMSDesonerado { get; set; }
        /// <summary>
        /// Until it is set, this holds default(CodigoMotivoDesoneracaoICMS), the enum's zero value.
        /// </summary>
        public CodigoMotivoDesoneracaoICMS CodigoMotivoDesoneracaoICMS { get; set; }
        public decimal ValorAbatimento { get; set; }
        #endregion

        #region ICMSOperacao
        public decimal ValorICMSOperacao { get; set; }
        #endregion

        #region DIFAL
        /// <summary>
        /// Base de cálculo do ICMS para UF destino (EC87)
        /// </summary>
        public decimal BaseCalculoDifal { get; set; }
        /// <summary>
        /// Aliquota Difal Interestadual (EC87)
        /// </summary>
        public decimal AliquotaDifal { get; set; }
        /// <summary>
        /// Valor Difal Interestadual (EC87)
        /// </summary>
        public decimal ValorDifal { get; set; }
        /// <summary>
        /// Valor Difal da UF Destino (EC87)
        /// </summary>
        public decimal ValorDifalUFDestino { get; set; }
        /// <summary>
        /// Valor Difal da UF Origem (EC87)
        /// </summary>
        public decimal ValorDifalUFOrigem { get; set; }
        /// <summary>
        /// Aliquota Interna UF Destino
        /// </summary>
        public decimal AliquotaInternaUFDestino { get; set; }
        #endregion

        #region FCP
        /// <summary>
        /// FCP and FCP ST each keep their own base, rate and value, and no code here links one to
        /// the other.
        /// </summary>
        public decimal BaseCalculoICMSFCP { get; set; }
        public decimal AliquotaICMSFCP { get; set; }
        public decimal ValorICMSFCP { get; set; }

        public decimal BaseCalculoICMSFCPST { get; set; }
        public decimal AliquotaICMSFCPST { get; set; }
        public decimal ValorICMSFCPST { get; set; }
        #endregion

        #region ICMSEfetivo
        /// <summary>
        /// The effective ICMS rate, base and value all have internal setters.
        /// </summary>
        public decimal AliquotaICMSEfetivo { get; internal set; }
        public decimal BaseCalculoICMSEfetivo { get; internal set; }
        public decimal ValorICMSEfetivo { get; internal set; }
        #endregion

        #region ICMSST
        /// <summary>
        /// Per-line accessory expenses, with an internal setter; Venda keeps its own public
        /// sale-level ValorDespesasAcessorias.
        /// </summary>
        public decimal ValorDespesasAcessorias { get; internal set; }
        public decimal PrecoPautaICMSST { get; set; }
        #endregion

        #region Contribuições Rurais
        /// <summary>
        /// Only ValorCDO has an internal setter. FETHAB, IMAFIR, IAGRO and FUNDEINFRA are the same
        /// four values that ContribuicoesRurais.SomaTaxas adds at sale level, while FUNDERSUL,
        /// FUNDEMS and CDO are left out of that sum.
        /// </summary>
        public decimal ValorCDO { get; internal set; }
        /// <summary>
        /// Valor da taxa de custeio FETHAB (Fundo Estadual de Transporte e Habitação) desembutida no produto que compõe a base de cálculo ICMS.
        /// </summary>
        public decimal ValorFETHAB { get; set; }
        public decimal ValorIMAFIR { get; set; }
        public decimal ValorFUNDERSUL { get; set; }
        public decimal ValorFUNDEMS { get; set; }
        /// <summary>
        /// Valor da Taxa de Custeio da Agricultura(IAGRO) desembutida no produto que compões a base de cálculo ICMS.
        /// </summary>
        public decimal ValorIAGRO { get; set; }
        /// <summary>
        /// Valor da Taxa de Custeio da Infraestrutura para o Desenvolvimento Econômico e Social do Mato Grosso do Sul desembutida no produto que compões a base de cálculo ICMS.
        /// </summary>
        public decimal ValorFUNDEINFRA { get; set; }
        #endregion

        #region LEI 12741
        /// <summary>
        /// The three LEI 12741 totals have internal setters, so callers can only read them.
        /// </summary>
        public decimal ValorTotalTributosFederal { get; internal set; }
        public decimal ValorTotalTributosEstadual { get; internal set; }
        public decimal ValorTotalTributosMunicipal { get; internal set; }

        #endregion

        #region PIS
        /// <summary>
        /// The rate has an internal setter, while the base, value and CST are public; COFINS below
        /// follows the same split.
        /// </summary>
        public decimal AliquotaPis { get; internal set; }
        public decimal BaseCalculoPis { get; set; }
        public decimal ValorPis { get; set; }
        public string CSTPis { get; set; }
        #endregion

        #region COFINS
        public decimal AliquotaCofins { get; internal set; }
        public decimal BaseCalculoCofins { get; set; }
        public decimal ValorCofins { get; set; }
        public string CSTCofins { get; set; }
        #endregion

        #region PIS/COFINS
        /// <summary>
        /// These fields are shared by PIS and COFINS and hold a single value for both.
        /// </summary>
        public string NaturezaReceitaPisCofins { get; set; }
        public decimal BaseCalculoCreditoPisCofins { get; set; }
        public TipoCreditoPisCofins TipoCreditoPisCofins { get; set; }
        public CodigoContribuicaoSocial CodigoContribuicaoSocial { get; set; }
        public string MensagemPisCofins { get; set; }
        #endregion

        #region PIS/COFINS Retenção
        /// <summary>
        /// Setter access differs within this group: the PIS rate and the COFINS value are public,
        /// while the PIS value and the COFINS rate are internal.
        /// </summary>
        public decimal AliquotaPisRetencao { get; set; }
        public decimal ValorPisRetencao { get; internal set; }
        public decimal AliquotaCofinsRetencao { get; internal set; }
        public decimal ValorCofinsRetencao { get; set; } 
        #endregion

        #region Mensagem PIS/COFINS Retenção
        public string MensagemPisCofinsRetencao { get; set; }
        #endregion

        #region ICMS Fundo de Reforma RS
        /// <summary>
        /// The rate, base and value are independent settable properties, and nothing here derives
        /// the value from the other two.
        /// </summary>
        public decimal PercentualAliquotaICMFundoReformaRS { get; set; }
        public decimal ValorBaseICMFundoReformaRS { get;  set; }
        public decimal ValorICMFundoReformaRS { get; set; } 
        #endregion

        #region ValorDepositoFundoReformaRS
        public decimal ValorDepositoFundoReformaRS { get; set; }
        #endregion
    }
}
