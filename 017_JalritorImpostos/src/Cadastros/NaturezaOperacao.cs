/*
 * Holds the settings of one operation as plain settable properties, with no logic of its own: CFOP
 * strings, CST and CSOSN codes split by inside or outside the state, PIS/Cofins flags and codes,
 * IPI and FCP switches, NFS-e retention options and switches for rural contributions. Venda
 * creates one default instance and exposes it through its NaturezaOperacao property, so a Venda
 * carries a single one of these for all of its items.
 */
using Jalritor.Util;

namespace Jalritor.Impostos.Cadastros
{
    public class NaturezaOperacao
    {
        public int Cod { get; set; }
        public TipoNaturezaOperacao Tipo { get; set; }
        /// <summary>
        /// The four CFOP strings are paired by inside or outside the state, with and without ST;
        /// nothing here picks between them.
        /// </summary>
        public string CFOPDentroUF { get; set; }
        public string CFOPForaUF { get; set; }
        public string CFOPDentroUFST { get; set; }
        public string CFOPForaUFST { get; set; }
        public string CFOPDentroUFServico { get; set; }
        public string CFOPForaUFServico { get; set; }
        public string CFOPTributacaoICMS { get; set; }
        public bool VendaMercadorias { get; set; }
        public bool DevolucaoNotaOrigem { get; set; }
        public bool RemessaEntregaFutura { get; set; }
        public bool GeraDiferencialAliquota { get; set; }
        /// <summary>
        /// CST and CSOSN each come in an inside-state and an outside-state variant, like the CFOP
        /// pairs above.
        /// </summary>
        public string CSTDentroEstado { get; set; }
        public string CSTForaEstado { get; set; }
        public string CSOSNDentroEstado { get; set; }
        public string CSOSNForaEstado { get; set; }
        public bool TributadoPis { get; set; }
        public bool TributadoCofins { get; set; }
        public string CSTPis { get; set; }
        public string CSTCofins { get; set; }
        public TipoCreditoPisCofins TipoCreditoPisCofins { get; set; }
        public string NaturezaReceitaPisCofins { get; set; }
        public decimal BaseCalculoCreditoPisCofins { get; set; }
        public bool NaoCalculaIPI { get; set; }
        public bool NaoCalculaFCP { get; set; }
        public string CSTIPI { get; set; }
        public bool IncluirIPIBaseICMS { get; set; }
        public CodigoContribuicaoSocial CodigoContribuicaoSocial { get; set; }
        public bool CalcularDiferencialAliquota { get; set; }
        public string MensagemFiscal { get; set; }
        
        /// <summary>
        /// Several NFS-e options are bool? rather than bool, so null is a third state apart from
        /// false, and a consumer has to treat an unset value differently from an explicit no.
        /// </summary>
        public bool? NFSeCalcularISSQN { get; set; }
        public bool NFSeReterISSQN { get; set; }
        public bool NFSeReterPisCofins { get; set; }
        public bool? NFSeReterCSLL { get; set; }
        public bool? NFSeReterIRRF { get; set; }
        public bool? NFSeReterINSS { get; set; }
        public bool? NFSeNaoConsiderarDeducoesBaseCalculoINSS { get; set; }
        public bool? NFSeNaoConsiderarDeducoesBaseCalculoISSQN { get; set; }
        public bool? NFSeNaoConsiderarDeducoesBaseCalculoIRRF { get; set; }
        public bool? NFSeNaoConsiderarDeducoesBaseCalculoCSLL { get; set; }
        /// <summary>
        /// These flags share their names with the values held in ContribuicoesRurais and
        /// ProdutoImposto.
        /// </summary>
        public bool DescontarFETHAB { get; set; }
        public bool DescontarIMAFIR { get; set; }
        public bool DescontarIAGRO { get; set; }
        public bool DescontarFUNDEINFRA { get; set; }
        public bool CalcularFUNDERSUL { get; set; }
        public bool CalcularFUNDEMS { get; set; }
        public bool CalcularCDO { get; set; }
        /// <summary>
        /// Código do Enquadramento do IPI - Tabela criada pelo cliente
        /// </summary>
        public int CodigoEnquadramentoIPI { get; set; }

        /// <summary>
        /// Valor Fundo Reforma RS
        /// </summary>
        public decimal? PercentualFundoReformaRS { get; set; }
        /// <summary>
        /// The property below just reads and writes this field, so it behaves like an auto-property
        /// that starts at 0.
        /// </summary>
        private decimal __PercentualDeducao;

        public decimal PercentualDeducao { get => __PercentualDeducao; set => __PercentualDeducao = value; }

        public FinalidadeNF FinalidadeNFe { get; set; }
    }
}
