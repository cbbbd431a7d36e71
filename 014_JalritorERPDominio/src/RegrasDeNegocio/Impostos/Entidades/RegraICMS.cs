/*
 * Holds one ICMS rule as plain properties with no logic. Some properties are the keys the rule
 * applies to: company, customer, product, operation nature, CFOP, region, regime and person type.
 * The rest are the rates, bases, tax codes and options for ST, DIFAL, IPI, FCP and relief.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.Entidades
{
    /// <summary>
    /// Declared without an access modifier, so it is internal and usable only inside this assembly.
    /// </summary>
    class RegraICMS
    {

        /// <summary>
        /// Value-typed members default to zero, false or the enum's zero value, so an unset rate or
        /// code reads the same as a real zero.
        /// </summary>
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int CodClientes { get; set; }
        /// <summary>
        /// Stored as byte, like NaoCalcularIPI, IncluirIPIBaseICMS, NaoSubtrairICMSProprioDaST,
        /// ContribuinteICMS and the two ST flags below; the type does not limit these to 0 or 1.
        /// </summary>
        public byte InscricaoEstadual { get; set; }
        public int CodProdutos { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public string CFOP { get; set; }
        public int CodClientesAtividadeFiscal { get; set; }
        public string Regiao { get; set; }
        public int CodRegime { get; set; }
        public int TipoPessoa { get; set; }
        public decimal MVA { get; set; }
        public decimal Aliquota { get; set; }
        public decimal AliquotaST { get; set; }
        public decimal Base { get; set; }
        public decimal BaseST { get; set; }
        public string CST { get; set; }
        public string CSOSN { get; set; }
        public string NCM { get; set; }
        public string CEST { get; set; }
        public string MensagemICMS { get; set; }
        public string Mensagem { get; set; }
        public byte NaoCalcularIPI { get; set; }
        /// <summary>
        /// Unlike the byte flags, this and several other yes/no options are bool.
        /// </summary>
        public bool NaoCalcularDIFAL { get; set; }
        public Util.BaseCalculoDIFAL TipoBaseCalculoDIFAL { get; set; }
        public decimal BaseCalculoDIFAL { get; set; }
        public byte IncluirIPIBaseICMS { get; set; }
        public bool NaoIncluirFreteBaseICMS { get; set; }
        public byte NaoSubtrairICMSProprioDaST { get; set; }
        public int Origem { get; set; }
        public byte ContribuinteICMS { get; set; }
        public string CFOPDestino { get; set; }
        public decimal AliquotaICMDiferido { get; set; }
        public byte NaoConsiderarMVaST { get; set; }
        public byte SubtrairICMdaSTreduzindoBaseST { get; set; }
        public decimal PercentualCargaTributariaMedia { get; set; }
        public string CodigoBeneficioFiscal { get; set; }
        public byte CodigoMotivoDesoneracaoICMS { get; set; }
        public bool DesconsiderarIcmsDesoneradoTotalNF { get; set; }
        public decimal AliquotaFCPICMS { get; set; }
        public bool CalcularValorFCPBaseCheia { get; set; }
        public bool PrecoAbaixoPauta { get; set; }
        public int CodProdutosCategoriaFiscal { get; set; }
        public bool NaoAplicarCalculoSTNormativa39 { get; set; }
        public Util.TipoCalculoDIFAL TipoCalculoDIFAL { get; set; }
        public Repositorio.ModelERP.FormatoCalculoBaseICMSIPI FormatoCalculoBaseICMSIPI { get; set; }
        public string CSTIPI { get; set; }
        public int CodigoEnquadramentoIPI { get; set; }
        /// <summary>
        /// This and the nullable members after it keep null distinct from false or zero.
        /// </summary>
        public  bool? CalcularFundoReformaRS { get; set; }
        public  decimal? PercentualFundoReformaRS { get; set; }
        public Util.TipoCustoBaseCalculoICMSIPI? TipoCustoBaseCalculoICMS { get; set; }
        public Util.TipoCustoBaseCalculoICMSIPI? TipoCustoBaseCalculoIPI { get; set; }
        public Util.FormatoCalculoIcmsDesonerado CalculoIcmsDesonerado { get; set; }
        public bool? BuscaAliquotaInterestadualUF { get; set; }
    }
}
