/*
 * Holds one row of the payment return report, produced by Retornos.CarregaRetornoImpressao and
 * bound under the data source name MV_RetornoPagamento.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Impressao.Retorno.ModelView
{
    public class MV_RetornoPagamento
    {
        public string Numero { get; set; }
        public string CodigoBarras { get; set; }
        public string Fornecedor { get; set; }
        public DateTime DataVencimento { get; set; }
        public DateTime DataPagamento { get; set; }
        public decimal ValorTitulo { get; set; }
        public decimal ValorPago { get; set; }
        public string TipoRetornoDescricaoPrincipal { get; set; }
    }
}
