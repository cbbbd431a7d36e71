// Members of TAB_FinanceiroTitulosPagamentosRetornos that the financial rules (titles, bank remittances and returns, card
// reconciliation, bank webhooks) read and write; the map leaves them to EF's conventions (a column of the same name).
// Validar runs the rules' validation of the base class; a payment return another file already brought in is refused.
using System;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_FinanceiroTitulosPagamentosRetornos : EntidadeRN
    {
        public DateTime? DataOcorrencia { get; set; }
        public DateTime DataPagamento { get; set; }
        public DateTime DataVencimento { get; set; }
        public Guid IDGuid { get; set; }
        public string NomeArquivo { get; set; }
        public int NumeroBancoArquivo { get; set; }
        public int TipoRetorno { get; set; }

        /// <summary>
        /// A return record equal in bank, bar code, number, reason code, bill value and paid value
        /// to one another file already brought in is refused, so the same payment is recorded once.
        /// </summary>
        protected override void ValidarAoIncluir()
        {
            bool importadoPorOutroArquivo = _db.TAB_FinanceiroTitulosPagamentosRetornos.Any(x =>
                x.CodBancos == CodBancos && x.CodigoBarras == CodigoBarras && x.Numero == Numero &&
                x.OcorrenciaCodigoMotivo == OcorrenciaCodigoMotivo && x.ValorTitulo == ValorTitulo &&
                x.ValorPago == ValorPago && x.IDGuid != IDGuid);

            if (importadoPorOutroArquivo)
                _inconformidades.Add(new RegraInvalida("Retorno de pagamento já importado por outro arquivo.", "CodigoBarras"));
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
