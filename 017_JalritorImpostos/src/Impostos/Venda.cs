/*
 * Gathers everything one sale's calculation works from: one customer, one operation and one
 * configuration; lists of companies, products, ICMS and PIS/Cofins rules and FCP settings; and the
 * sale lines. The constructor fills every object and list property and sets Sistema to ERP360,
 * leaving only the string ModeloNF null. Internal members decide ISSQN incidence from a company's
 * city code and lazily sum the item totals, acréscimos and descontos from ItensVenda.
 */
using Jalritor.Impostos.Cadastros;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.Impostos.Impostos
{
    public class Venda
    {
        public Venda()
        {
            Sistema = Sistema.ERP360;
            Cliente = new Cliente();
            Configuracao = new Configuracao();
            ConfiguracaoFCP = new List<ConfiguracaoFCP>();
            Empresa = new List<Empresa>();
            ItensVenda = new List<ItemVenda>();
            NaturezaOperacao = new NaturezaOperacao();
            Produtos = new List<Produto>();
            ProdutosBeneficioFiscal = new List<ProdutoBeneficioFiscal>();
            ProdutosICMS = new List<ProdutoICMS>();
            RegrasICMS = new List<RegraICMS>();
            RegrasICMSInterestadual = new List<RegraICMSInterestadual>();
            RegrasPisCofins = new List<RegraPisCofins>();
            RegrasPisCofinsRetencao = new List<RegraPisCofinsRetencao>();
            ContribuicoesRurais = new ContribuicoesRurais();
        }

        #region Propriedades

        public Sistema Sistema { get; set; }

        public int CodigoClientePortal { get; set; }
        
        public int CodCidadeIBGEIncidenciaISSQN { get; set; }

        public decimal AliquotaIncidenciaISSQN { get; set; }

        /// <summary>
        /// Inside or outside is decided by comparing the company's IBGE city code with
        /// CodCidadeIBGEIncidenciaISSQN. If
        /// the incidence code is left at 0, it only matches a company whose code is also 0.
        /// </summary>
        internal IncidenciaISSQN IncidenciaISSQN(Empresa empresa)
        {
            // For example, a company with code 1234567 and an incidence code of 1234567 gives
            // Dentro_Municipio, and any other pair gives Fora_Municipio.
            return empresa.CodCidadeIBGE == CodCidadeIBGEIncidenciaISSQN ? Jalritor.Impostos.IncidenciaISSQN.Dentro_Municipio : Jalritor.Impostos.IncidenciaISSQN.Fora_Municipio;
        }
        
        public bool VendaInterestadualRetiradaPresencial { get; set; }

        public string ModeloNF { get; set; }

        public decimal ValorDespesasAcessorias { get; set; }

        public decimal ValorOutrasDeducoesNFSE { get; set; }

        #endregion

        #region Classes

        public Cliente Cliente { get; set; }
        /// <summary>
        /// Empresa is a list while Cliente is a single object; IncidenciaISSQN takes the company as
        /// an argument, so the caller chooses which entry applies.
        /// </summary>
        public List<Empresa> Empresa { get; set; }
        public NaturezaOperacao NaturezaOperacao { get; set; }
        public List<Produto> Produtos { get; set; }
        public List<ProdutoBeneficioFiscal> ProdutosBeneficioFiscal { get; set; }
        public List<ProdutoICMS> ProdutosICMS { get; set; }
        public List<RegraICMSInterestadual> RegrasICMSInterestadual { get; set; }
        public List<RegraICMS> RegrasICMS { get; set; }
        public List<RegraPisCofins> RegrasPisCofins { get; set; }
        public List<RegraPisCofinsRetencao> RegrasPisCofinsRetencao { get; set; }
        public Configuracao Configuracao { get; set; }
        public List<ConfiguracaoFCP> ConfiguracaoFCP { get; set; }
        /// <summary>
        /// The list is typed as ItemVenda, so ProdutoImposto instances, which derive from it, fit
        /// here too; the cached sums below read this list, and if it is set to null, Sum throws
        /// ArgumentNullException.
        /// </summary>
        public List<ItemVenda> ItensVenda { get; set; }

        public ContribuicoesRurais ContribuicoesRurais { get; set; }
        #endregion

        /// <summary>
        /// Zero means not yet computed: the first read sums ItensVenda and keeps the result. If
        /// items total 150.00 and another item of 50.00 is added later, reads still return 150.00
        /// until the setter assigns 0, after which the next read gives 200.00. A sum that really is
        /// 0 is recomputed on every read.
        /// </summary>
        private decimal _ValorTotalItensVenda = 0;
        internal decimal ValorTotalItensVenda { get { return _ValorTotalItensVenda == 0 ? _ValorTotalItensVenda = ItensVenda.Sum(x => x.ValorTotal) : _ValorTotalItensVenda; } set { _ValorTotalItensVenda = value; } }

        private decimal _ValorAcrecimoItensVenda = 0;
        /// <summary>
        /// Follows the same zero-means-uncached rule as the total above, so a sale with no
        /// acréscimos is summed again on each read.
        /// </summary>
        internal decimal ValorAcrecimoItensVenda { get { return _ValorAcrecimoItensVenda == 0 ? _ValorAcrecimoItensVenda = ItensVenda.Sum(x => x.ValorAcrescimo) : _ValorAcrecimoItensVenda; } set { _ValorAcrecimoItensVenda = value; } }

        private decimal _ValorDescontoItensVenda = 0;
        /// <summary>
        /// Follows the same caching rule for descontos; the setter can also force any value, and
        /// that value is kept until it is set back to 0.
        /// </summary>
        internal decimal ValorDescontoItensVenda { get { return _ValorDescontoItensVenda == 0 ? _ValorDescontoItensVenda = ItensVenda.Sum(x => x.ValorDesconto) : _ValorDescontoItensVenda; } set { _ValorDescontoItensVenda = value; } }
    }
}
