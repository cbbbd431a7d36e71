// Members of TAB_FinanceiroTitulosCobrancasRetornos that the financial rules (titles, bank remittances and returns, card
// reconciliation, bank webhooks) read and write; the map leaves them to EF's conventions (a column of the same name).
// Validar runs the rules' validation of the base class: a new entry is dated with its import, and a collection return
// another file already brought in is refused.
using System;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_FinanceiroTitulosCobrancasRetornos : EntidadeRN
    {
        public bool Baixa { get; set; }
        public DateTime? DataCredito { get; set; }
        public DateTime? DataEmissao { get; set; }
        public DateTime DataImportacao { get; set; }
        public DateTime? DataOcorrencia { get; set; }
        public DateTime? DataPagamento { get; set; }
        public DateTime? DataPagamentoBoleto { get; set; }
        public DateTime? DataTarifa { get; set; }
        public DateTime? DataVencimento { get; set; }
        public Guid IDGuid { get; set; }
        public int? IntermediadorPagamentoIDTransacao { get; set; }
        public Jalritor.Boleto.Layout Layout { get; set; }
        public string NomeArquivo { get; set; }
        public int NumeroBancoArquivo { get; set; }
        public bool Tarifa { get; set; }

        /// <summary>
        /// A collection return entry equal in bank, nosso número, number, return and reason codes,
        /// return kind, value and fee to one another file already brought in is refused, so the
        /// same settlement is recorded once.
        /// </summary>
        protected override void ValidarAoIncluir()
        {
            #region Campos Automáticos

            DataImportacao = DateTime.Now;

            #endregion

            bool importadoPorOutroArquivo = _db.TAB_FinanceiroTitulosCobrancasRetornos.Any(x =>
                x.CodBancos == CodBancos && x.NossoNumero == NossoNumero && x.Numero == Numero &&
                x.OcorrenciaCodigoRetorno == OcorrenciaCodigoRetorno && x.OcorrenciaCodigoMotivo == OcorrenciaCodigoMotivo &&
                x.TipoRetorno == TipoRetorno && x.Valor == Valor && x.ValorTarifa == ValorTarifa && x.IDGuid != IDGuid);

            if (importadoPorOutroArquivo)
                _inconformidades.Add(new RegraInvalida("Retorno de cobrança já importado por outro arquivo.", "NossoNumero"));
        }

        /// <summary>
        /// Runs the entity's validation for the operation before the caller saves it.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
    }
}
