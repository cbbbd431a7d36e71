using Jalritor.Util;
using System.Collections.Generic;

namespace Jalritor.Impostos.Cadastros
{
    /// <summary>
    /// Product record. The constructor starts ProdutoCusto empty, so that list is never null after
    /// construction.
    /// </summary>
    public class Produto
    {
        public Produto()
        {
            ProdutoCusto = new List<ProdutoCusto>();
        }

        public int Cod { get; set; }
        public List<ProdutoCusto> ProdutoCusto { get; set; }
        public string NCM { get; set; }
        public string CEST { get; set; }
        public string CNAE { get; set; }
        public bool CalcularISSQN { get; set; }
        public bool CalcularIRRF { get; set; }
        public bool CalcularINSS { get; set; }
        /// <summary>
        /// ReterISSQN defaults to false, so ISSQN is not withheld unless this is set.
        /// </summary>
        public bool ReterISSQN { get; set; } = false;
        public OrigemProduto Origem { get; set; }
        public decimal MVA { get; set; }
        public decimal AliquotaIPI { get; set; }
        public string CSTIPIEntrada { get; set; }
        public string CSTIPISaida { get; set; }
        public decimal BaseCalculoST { get; set; }
        public bool ReterCSLL { get; set; }
        public decimal AliquotaISSQN { get; set; }
        public decimal AliquotaIRRF { get; set; }
        /// <summary>
        /// Starts at 0, so there is no deduction unless one is set.
        /// </summary>
        private decimal __PercentualDeducao = 0;
        public decimal PercentualDeducao { get => __PercentualDeducao; set => __PercentualDeducao = value; }
        /// <summary>
        /// The Taxa fields are rates. The matching Valor fields on ProdutoImposto hold the amounts.
        /// </summary>
        public decimal TaxaCDO { get; set; }
        public decimal TaxaFETHAB { get; set; }
        /// <summary>
        /// Informar a taxa desembutida no produto. Valor que esta incluso no preço unitario e faz parte da base de calculo do ICMS Estadual
        /// </summary>
        public decimal TaxaIMAFIR { get; set; }
        public decimal TaxaFUNDERSUL { get; set; }
        public decimal TaxaFUNDEMS { get; set; }
        /// <summary>
        /// Informar a taxa IAGRO desembutida no produto. Valor que esta incluso no preço unitario e faz parte da base de calculo do ICMS Estadual
        /// </summary>
        public decimal TaxaIAGRO { get; set; }
        /// <summary>
        /// Informar a taxa FUNDEINFRA desembutida no produto. Valor que esta incluso no preço unitario e faz parte da base de calculo do ICMS Estadual
        /// </summary>
        public decimal TaxaFUNDEINFRA { get; set; }
        public decimal PesoSaco { get; set; }
        public int CodProdutoCategoriaFiscal { get; set; }
        public string CodigoANP { get; set; }

        /// <summary>
        /// Conversor usado para calcular DIFAL EC 87, utilizado quando a unidade tributável é diferente da unidade informada na venda
        /// </summary>
        public decimal ConversorUnidadeTributavel { get; set; }
        /// <summary>
        /// Utilizar junto com o conversor do campo acima ConversorUnidadeTributavel
        /// </summary>
        public TipoConversorUnidadeTributavel TipoConversorUnidadeTributavel { get; set; }

        #region Preco Pauta
        /// <summary>
        /// PrecoPauta is a plain value here, while PrecoPautaUFDestino carries a full setup and may
        /// be null.
        /// </summary>
        public decimal PrecoPauta { get; set; }
        public PrecoPauta PrecoPautaUFDestino { get; set; }
        #endregion

        #region Pis
        /// <summary>
        /// The CST is kept separately for entry and exit notes, and the calculation picks one by
        /// direction.
        /// </summary>
        public string CSTPISEntrada { get; set; }
        public string CSTPISSaida { get; set; }
        #endregion

        #region Cofins
        public string CSTCofinsEntrada { get; set; }
        public string CSTCofinsSaida { get; set; }
        #endregion

        #region Pis/Cofins
        /// <summary>
        /// Tipo Tributacao Pis/Cofins: 0 = Nao preenchido (NATOP); 1 = Tributado Faturamento; 2 = Aliquota Ano; 9 = Monofasico/Subtituicao 3 = Com Cota 4 = Sem Incidencia
        /// Usado pela função RegistrarRegraPisCofins para montar PisCofins para gerar Nota e usado na classe RegraPisCofins para retenção
        /// </summary>
        public byte PisCofins { get; set; }
        public decimal AliquotaPis { get; set; }
        public decimal AliquotaCofins { get; set; }
        public string NaturezaReceitaPisCofins { get; set; }
        public decimal BaseCalculoCreditoPisCofins { get; set; }
        public TipoCreditoPisCofins TipoCreditoPisCofins { get; set; }
        public CodigoContribuicaoSocial CodigoContribuicaoSocial { get; set; }
        #endregion

        #region NCM
        /// <summary>
        /// Rates used for the approximate tax totals: federal or federal import depending on
        /// origin, plus state and municipal.
        /// </summary>
        public decimal NCMAliquotaFederal { get; set; }
        public decimal NCMAliquotaFederalImportacao { get; set; }
        public decimal NCMAliquotaEstadual { get; set; }
        public decimal NCMAliquotaMunicipal { get; set; }
        #endregion

        #region EnquadramentoIPI
        /// <summary>
        /// Código do Enquadramento do IPI - Tabela criada pelo cliente
        /// </summary>
        public int CodigoEnquadramentoIPI { get; set; }
        #endregion
    }
}
