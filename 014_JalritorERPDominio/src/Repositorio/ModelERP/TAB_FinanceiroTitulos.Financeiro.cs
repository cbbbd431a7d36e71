// Members of TAB_FinanceiroTitulos that the financial rules (titles, bank remittances and returns, card
// reconciliation, bank webhooks) read and write; the map leaves them to EF's conventions (a column of
// the same name). Validar runs the rules' validation of the base class.
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_FinanceiroTitulos : EntidadeRN
    {
        public int? Adiantamento { get; set; }
        public string ArquivoBoletoPDF { get; set; }
        public byte? Boleto { get; set; }
        /// <summary>
        /// None of these keys has a navigation property on the class, so the bank, chart, history,
        /// user and seller rows must be fetched by querying with the value.
        /// </summary>
        public int? CodBancos { get; set; }
        public int? CodContratosGraos { get; set; }
        public int? CodContratosGraosCPR { get; set; }
        public int? CodContratosGraosCPRBaixas { get; set; }
        public int? CodFinanceiroAdiantamentos { get; set; }
        public int? CodFinanceiroTipoDocumentos { get; set; }
        public int? CodHistoricos { get; set; }
        public string CodigoBarras { get; set; }
        public int? CodNaturezaOperacao { get; set; }
        public int? CodPlanoContas { get; set; }
        public int? CodPlanoContasTaxaCartao { get; set; }
        public int? CodUsuarios { get; set; }
        public int? CodUsuariosCriacao { get; set; }
        public int? CodVendedores { get; set; }
        public int? CodVendedoresAuxiliar { get; set; }
        /// <summary>
        /// Every date of the title here is nullable, so filters, comparisons and sorting must
        /// handle a missing value.
        /// </summary>
        public DateTime? DataAlteracao { get; set; }
        public DateTime? DataCriacao { get; set; }
        public DateTime? DataEmissao { get; set; }
        public DateTime? DataPagamento { get; set; }
        public DateTime? DataProgramacao { get; set; }
        public DateTime? DataVencimento { get; set; }
        public string DCAgencia { get; set; }
        public string DCCOnta { get; set; }
        public bool? DebitoConta { get; set; }
        public bool? EmailEnviado { get; set; }
        public bool? EmailRecebido { get; set; }
        public byte? EnviadoBanco { get; set; }
        /// <summary>
        /// Enum types from Jalritor.Boleto.Pagamento.UtilPagamento held as nullable, so a title can
        /// carry no value for them.
        /// </summary>
        public Jalritor.Boleto.Pagamento.UtilPagamento.FormaLancamento? FormaLancamento { get; set; }
        public string FormaPagamento { get; set; }
        public Jalritor.Boleto.Pagamento.UtilPagamento.FormatoPagamento? FormatoPagamento { get; set; }
        public string IDCartao { get; set; }
        public string IDTransacaoCartao { get; set; }
        /// <summary>
        /// Unlike the flags around it this bool is not nullable: it is false on a new instance and
        /// is never null.
        /// </summary>
        public bool IntegradoConciliadorasCartoes { get; set; }
        public string LinhaDigitavel { get; set; }
        public string MensagemErroEnvioEmail { get; set; }
        public bool? MetodoControleTaxaCartoes { get; set; }
        public string NossoNumero { get; set; }
        public string NSUCartao { get; set; }
        public string Numero { get; set; }
        public string NumeroControleOrigem { get; set; }
        public string ObservacaoHistorico { get; set; }
        public byte? ParcelaCartao { get; set; }
        public string PixPagamento { get; set; }
        public string Registro { get; set; }
        public int? Sequencia { get; set; }
        public decimal? TaxaBancaria { get; set; }
        public string Tipo { get; set; }
        public int? TipoCartao { get; set; }
        public Jalritor.Boleto.Pagamento.UtilPagamento.TipoChavePIX? TipoChavePIX { get; set; }
        public Jalritor.Boleto.Pagamento.UtilPagamento.TipoCodigoBarrasPagamento? TipoCodigoBarrasPagamento { get; set; }
        public byte? TipoDocumentoLivroCaixaDigitalProdutorRural { get; set; }
        public byte? TotalParcelasCartao { get; set; }

        /// <summary>
        /// Runs the entity's validation for the operation before the caller saves it.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            // The validation kind and context are stored before the parameterless EntidadeRN
            // Validar runs, because the rule checks, such as the duplicate queries in the return
            // entities, read these fields.
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
    }
}
