/*
 * Carries one PIS/COFINS rule with its settings and display texts, plus the lists of linked
 * natures, NCMs, companies and product fiscal categories. Two read-only properties turn the
 * numeric person-type and regime codes into labels. The same number can mean different things in
 * each: 0 is "Física" for person type but "Ambos" for regime.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.Empresas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.NaturezaOperacao.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.NCM.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.ProdutosCategoriaFiscal.Entidades;

using System.Collections.Generic;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.Entidades
{
    public class MV_RegrasPisCofins
    {
        /// <summary>
        /// The four child lists start empty, so callers can add items without null checks. They are
        /// settable, though, so assigning null replaces them.
        /// </summary>
        public MV_RegrasPisCofins()
        {
            NaturezasOperacaoRegrasPisCofins = new List<MV_NaturezasOperacaoRegrasPisCofins>();
            NCMRegrasPisCofins = new List<MV_NCMRegrasPisCofins>();
            EmpresasRegrasPisCofins = new List<MV_EmpresasOperacaoRegrasPisCofins>();
            ProdutosCategoriaFiscalRegrasPisCofins = new List<MV_ProdutosCategoriaFiscalRegrasPisCofins>();
        }
        public bool Edit { get; set; }
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public int CodEmpresas { get; set; }
        public string Empresas { get; set; }
        public int CodClientes { get; set; }
        public string Cliente { get; set; }
        public int CodTipoPessoa { get; set; }
        public string TipoPessoa
        {
            get
            {
                // Only 0 and 1 map to a single type. Any other code, such as 2 or -1, yields
                // "Ambas".
                switch (CodTipoPessoa)
                {
                    case 0:
                        return "Física";
                    case 1:
                        return "Jurídica";
                    default:
                        return "Ambas";
                }
            }
        }
        public int CodRegime { get; set; }
        public string Regime
        {
            get
            {
                // Codes 1 to 5 name a specific regime and 0 means both. Any other code, for
                // example 6, yields an empty string rather than an error.
                switch (CodRegime)
                {
                    case 0:
                        return "Ambos";
                    case 1:
                        return "Simples Nacional";
                    case 2:
                        return "Lucro Presumido";
                    case 3:
                        return "Lucro Real";
                    case 4:
                        return "MEI";
                    case 5:
                        return "ME";
                    default:
                        return "";
                }
            }
        }
        public int CodClientesAtividadeFiscal { get; set; }
        public string ClientesAtividadeFiscal { get; set; }
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public string NCM { get; set; }
        public bool Pis { get; set; }
        /// <summary>
        /// The CST and the credit, revenue, base and contribution codes are kept here as strings,
        /// while FiltrosInconformidades holds the comparable values as integers.
        /// </summary>
        public string CSTPis { get; set; }
        public string CodTipoCreditoPisCofins { get; set; }
        public string NaturezaReceitaPisCofins { get; set; }
        public string BaseCalculoCreditoPisCofins { get; set; }
        public string CFOP { get; set; }
        public string CodigoContribuicaoSocial { get; set; }
        public bool UtilizarLucroBaseCalculoPisCofins { get; set; }
        public decimal AliquotaPIS { get; set; }
        public decimal AliquotaCofins { get; set; }
        public bool DiminuirValorICMBasePisCofins { get; set; }
        public bool DiminuirValorSTBasePisCofins { get; set; }
        public decimal PercentualReducaoBaseCalculoPisCofins { get; set; }
        public bool Cofins { get; set; }
        public string CSTCofins { get; set; }
        public bool Ativo { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public string NaturezaOperacao { get; set; }
        public string Mensagem { get; set; }
        /// <summary>
        /// These lists hold the child links shown with the rule. Each item's Cod is the link row's
        /// key used by the matching Excluir classes.
        /// </summary>
        public List<MV_NaturezasOperacaoRegrasPisCofins> NaturezasOperacaoRegrasPisCofins { get; set; }
        public List<MV_EmpresasOperacaoRegrasPisCofins> EmpresasRegrasPisCofins { get; set; }
        public List<MV_NCMRegrasPisCofins> NCMRegrasPisCofins { get; set; }
        public List<MV_ProdutosCategoriaFiscalRegrasPisCofins> ProdutosCategoriaFiscalRegrasPisCofins { get; set; }
    }
}
