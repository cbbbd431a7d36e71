/*
 * Holds one PIS/COFINS rule as plain properties. Identifier and classification fields sit beside a
 * TipoPisCofins switch, a CST string and a rate for each of the two taxes, plus credit codes, base
 * adjustments and a message. A new instance is Isento for both Pis and Cofins. Both code enums
 * start at NaoInformado_SegueProduto, since each is the 0 member.
 */
using Jalritor.Util;

namespace Jalritor.Impostos.Cadastros {
    public class RegraPisCofins {
        public int Cod { get; set; }
        public int CodEmpresa { get; set; }
        public int CodCliente { get; set; }
        public int CodClienteAtividadeFiscal { get; set; }
        public int CodProduto { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public RegimeCliente RegimeCliente { get; set; }
        public TipoPessoaRegraICMS TipoPessoa { get; set; }
        public string NCM { get; set; }
        public string CFOP { get; set; }
        public int CodProdutoCategoriaFiscal { get; set; }
        public TipoPisCofins Pis { get; set; }
        public string CSTPis { get; set; }
        public decimal AliquotaPis { get; set; }
        public TipoPisCofins Cofins { get; set; }
        public string CSTCofins { get; set; }
        public decimal AliquotaCofins { get; set; }
        public TipoCreditoPisCofins TipoCreditoPisCofins { get; set; }
        public CodigoContribuicaoSocial CodigoContribuicaoSocial { get; set; }
        public string NaturezaReceitaPisCofins { get; set; }
        public decimal BaseCalculoCreditoPisCofins { get; set; }
        public bool UtilizarLucroBaseCalculoPisCofins { get; set; }
        public bool DiminuirValorICMBasePisCofins { get; set; }
        public bool DiminuirValorSTBasePisCofins { get; set; }
        public decimal PercentualReducaoBaseCalculoPisCofins { get; set; }
        public string Mensagem { get; set; }
    }
}
