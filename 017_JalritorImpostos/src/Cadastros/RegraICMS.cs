/*
 * Holds one ICMS rule as plain settable properties with no logic of its own. Identifier and
 * classification fields sit beside the rates, base percentages and flags that a calculation reads.
 * The file also declares TipoCFOP in the parent namespace. Unset ints and decimals read 0, strings
 * read null, and enum fields read value 0.
 */
using Jalritor.Util;

namespace Jalritor.Impostos.Cadastros {
    public class RegraICMS {
        /// <summary>
        /// As ints, Cod and the other Cod fields hold 0 when never assigned, so an unset key cannot
        /// be told apart from an explicit 0.
        /// </summary>
        public int Cod { get; set; }
        public int CodEmpresa { get; set; }
        public int CodCliente { get; set; }
        public int CodClienteAtividadeFiscal { get; set; }
        public int CodProduto { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public string CFOP { get; set; }
        public string CFOPDestino { get; set; }
        /// <summary>
        /// Regiao is kept as free text, not as the Regiao enum, so its values are not checked
        /// against that enum's members.
        /// </summary>
        public string Regiao { get; set; }
        /// <summary>
        /// Defaults to Sem_IE, the implicit 0 member.
        /// </summary>
        public TipoInscricaoEstadual TipoInscricaoEstadual { get; set; }
        /// <summary>
        /// Defaults to Ambos, which is declared as 0.
        /// </summary>
        public RegimeCliente RegimeCliente { get; set; }
        /// <summary>
        /// TipoPessoaRegraICMS adds Ambos to Fisica and Juridica; a new rule starts at Fisica, the
        /// implicit 0.
        /// </summary>
        public TipoPessoaRegraICMS TipoPessoa { get; set; }
        public decimal MVA { get; set; }
        public decimal AliquotaICMS { get; set; }
        public decimal PercentualBaseCalculoICMS { get; set; }
        public string MensagemICMS { get; set; }
        public decimal AliquotaInternaUFDestino { get; set; }
        public decimal PercentualBaseCalculoICMSST { get; set; }
        public decimal AliquotaICMDiferido { get; set; }
        public decimal PercentualCargaTributariaMedia { get; set; }
        public decimal AliquotaICMSFCP { get; set; }
        public bool CalcularValorFCPBaseCheia { get; set; }
        public string CST { get; set; }
        public string CSOSN { get; set; }
        public string NCM { get; set; }
        public string CEST { get; set; }
        public bool NaoCalcularIPI { get; set; }
        public bool NaoCalcularDIFAL { get; set; }
        public BaseCalculoDIFAL TipoBaseCalculoDIFAL { get; set; }
        public decimal BaseCalculoDIFAL { get; set; }
        public bool IncluirIPIBaseICMS { get; set; }
        public bool NaoSubtrairICMSProprioDaST { get; set; }
        public bool NaoIncluirFreteBaseICMS { get; set; }
        public bool NaoIncluirValorFreteBaseIPI { get; set; }
        public bool NaoConsiderarMVAST { get; set; }
        public bool SubtrairICMdaSTReduzindoBaseST { get; set; }
        /// <summary>
        /// OrigemProduto defaults to _0 and ContribuinteICMS to NaoContribuinteICMS, both value 0.
        /// </summary>
        public OrigemProduto OrigemProduto { get; set; }
        public ContribuinteICMS ContribuinteICMS { get; set; }
        public int CodProdutoCategoriaFiscal { get; set; }
        public string CodigoBeneficioFiscal { get; set; }
        public bool DesconsiderarIcmsDesoneradoTotalNF { get; set; }
        public bool PrecoAbaixoPauta { get; set; }
        public bool NaoAplicarCalculoSTNormativa39 { get; set; }
        public CodigoMotivoDesoneracaoICMS CodigoMotivoDesoneracaoICMS { get; set; }
        public FormatoCalculoIcmsDesonerado FormatoCalculoIcmsDesonerado { get; set; }
        public TipoCalculoDIFAL TipoCalculoDIFAL { get; set; }
        /// <summary>
        /// FormatoCalculoBaseICMSIPI starts at 1, so an unset value here matches no member.
        /// </summary>
        public FormatoCalculoBaseICMSIPI FormatoCalculoBaseICMSIPI { get; set; }
        public string CSTIPI { get; set; }
        public int CodigoEnquadramentoIPI { get; set; }
        /// <summary>
        /// These five nullable properties start as null, which keeps unset apart from false or
        /// zero.
        /// </summary>
        public bool? CalcularFundoReformaRS { get; set; }
        public decimal? PercentualFundoReformaRS { get; set; }
        public TipoCustoBaseCalculoICMSIPI? TipoCustoBaseCalculoICMS { get; set; }
        public TipoCustoBaseCalculoICMSIPI? TipoCustoBaseCalculoIPI { get; set; }
        public bool? BuscaAliquotaInterestadualUF { get; set; }

    }
}

namespace Jalritor.Impostos {
    /// <summary>
    /// Values are explicit, so Normal is also the default 0.
    /// </summary>
    public enum TipoCFOP {
        Normal = 0, SubstituicaoTributaria = 1, Servicos = 2
    }
}
