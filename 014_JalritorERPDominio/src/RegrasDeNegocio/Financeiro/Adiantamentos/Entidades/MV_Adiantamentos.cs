/*
 * Data carriers for recording an advance payment. MV_Adiantamentos gathers the origin, client,
 * company, dates, amounts, document-type codes, payment-form counts and related codes. It also
 * holds a cost-centre table and web-page objects (UpdatePanel, print mode), which tie it to the
 * calling page. MV_AdiantamentosRetorno carries the outcome back: the generated advance code, or
 * the error details.
 */
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Enumerados;
using Jalritor.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Adiantamentos.Entidades
{
    //CLASSE ADIANTAMENTOS MASTERVENDAS
    public class MV_Adiantamentos
    {
        /// <summary>
        /// Initialising CentrosCusto means callers never meet a null table, but the new table has
        /// no columns until someone defines them.
        /// </summary>
        public MV_Adiantamentos()
        {
            this.CentrosCusto = new DataTable();
        }

        public Enumerados.Origem Origem { get; set; }

        public string Numero { get; set; }

        public string Tipo { get; set; }

        public int CodClientes { get; set; }

        public string Cliente { get; set; }

        public int CodEmpresas { get; set; }

        /// <summary>
        /// Both dates are kept as text; no parsing or format check happens in this class.
        /// </summary>
        public string DataLancamento { get; set; }

        public string DataVencimento { get; set; }

        //Valor principal
        public decimal Valor { get; set; }

        //Valor informado no controle de tela do centro de custo
        public decimal ValorTotalCentrosCusto { get; set; }

        //Soma de tudo das formas de pagamento, usado como informação para cadastrar no financeiro, apenas para finans grandes
        public decimal ValorTotalFormasPagamento { get; set; }

        public int CodFuncionarios { get; set; }

        public bool ObrigarTipoDocFormaPagamento { get; set; }

        public int CodAbreviaturaFinanceiroTipoDocumentos { get; set; }

        public int CodAbreviaturaFinanceiroTipoDocumentosFormaPagamento { get; set; }

        public bool ValidarTipoDocumentoLivroCaixaDigitalProdutorRural { get; set; }

        /// <summary>
        /// This uses the TipoDocumento enum imported from Financeiro.Enumerados, unlike the int
        /// document codes above it.
        /// </summary>
        public TipoDocumento CodTipoDocumentoLivroCaixaDigitalProdutorRural { get; set; }

        public int QuantidadeFormasPagamentoCheque { get; set; }

        public int QuantidadeFormasPagamentoCartao { get; set; }

        public string CodigosPedidosFormasPagamento { get; set; }

        public string CodigosPreVendaFormasPagamento { get; set; }

        public int CodMeiosPagamentos { get; set; }

        public int CodClientesInscricoes { get; set; }

        public string Historico { get; set; }

        public int CodFinanceiroTitulosSituacao { get; set; }
        public int CodPlanoContas { get; set; }

        public int CodNaturezaOperacao { get; set; }

        public int CodOrdensServicosNew { get; set; }
        public int CodComexProcessosFinanceiroPagamentosRecebimentos { get; set; }
        public int CodComexProcessos { get; set; }

        public int CodHistoricos { get; set; }

        public bool EmiteRecibo { get; set; }
        public bool GeraCobrancaFormasPagamentoPix { get; set; }

        /// <summary>
        /// Holding a WebForms UpdatePanel makes this model usable only from code that has the
        /// page's control instance.
        /// </summary>
        public UpdatePanel UpdatePanel { get; set; }

        public Util.ModoImpressao ModoImpressao { get; set; }

        /// <summary>
        /// This is the same DataTable created in the constructor unless a caller replaces it;
        /// replacing it with null removes that guarantee.
        /// </summary>
        public DataTable CentrosCusto { get; set; }

    }
    /// <summary>
    /// Result returned after processing an advance payment; the code and error fields sit side by
    /// side for the caller to inspect.
    /// </summary>
    public class MV_AdiantamentosRetorno
    {
        public int CodFinanceiroAdiantamentos { get; set; }
        /// <summary>
        /// Erro is typed object, so any value may be stored, while ErroMostrar and CampoErro are
        /// plain strings.
        /// </summary>
        public object Erro { get; set; }
        public string ErroMostrar { get; set; }
        public string CampoErro { get; set; }
        public int PainelMostrar { get; set; }
    }

}
