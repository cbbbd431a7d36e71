/*
 * Carries one PIS/COFINS rule record with its lookup keys and its tax settings. The keys cover
 * client, activity, company, product, fiscal category, regime, person type, NCM, CFOP and
 * operation nature. The settings cover rates, CST codes, credit and base-reduction settings, and a
 * message.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.Entidades
{
    /// <summary>
    /// Declared internal, so only code in this assembly can reference it.
    /// </summary>
    internal class RegraPisCofins
    {
        public bool Cofins { get; set; }
        public bool Pis { get; set; }
        public int CodClientes { get; set; }
        public int CodClientesAtividadeFiscal { get; set; }
        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public int CodProdutosCategoriaFiscal { get; set; }
        public int CodRegime { get; set; }
        public decimal AliquotaCofins { get; set; }
        public decimal AliquotaPis { get; set; }
        /// <summary>
        /// These flags and UtilizarLucroBaseCalculoPisCofins are only stored here. No code in the
        /// class applies them.
        /// </summary>
        public bool DiminuirValorICMBasePisCofins { get; set; }
        public bool DiminuirValorSTBasePisCofins { get; set; }
        public decimal PercentualReducaoBaseCalculoPisCofins { get; set; }
        public string BaseCalculoCreditoPisCofins { get; set; }
        public string CodigoContribuicaoSocial { get; set; }
        public string CodTipoCreditoPisCofins { get; set; }
        public string CSTCofins { get; set; }
        public string CSTPis { get; set; }
        public string NaturezaReceitaPisCofins { get; set; }
        public int Cod { get; set; }
        public bool UtilizarLucroBaseCalculoPisCofins { get; set; }
        public int TipoPessoa { get; set; }
        public string NCM { get; set; }
        public string CFOP { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public string Mensagem { get; set; }
    }
}
