/*
 * Holds one returned title, whether it came from a file, from the payment intermediary or from a
 * bank API. DataFiltro picks the date the title is filtered by, based on its origin and kind.
 */
using System;

namespace Jalritor.Boleto.Cobranca.Retorno.Entidades
{
    public class MV_Titulos
    {
        public string OcorrenciaCodigoRetorno { get; set; }

        public string OcorrenciaCodigoMotivo { get; set; }

        public Layout Layout { get; set; }

        public string Numero { get; set; }

        public int NumeroBancoArquivo { get; set; }

        public string NomeArquivo { get; set; }

        public decimal Valor { get; set; }

        public DateTime? DataVencimento { get; set; }

        public decimal ValorRecebido { get; set; }

        public decimal Juros { get; set; }

        public decimal Multa { get; set; }

        public decimal Desconto { get; set; }

        public DateTime? DataPagamento { get; set; }

        public DateTime? DataOcorrencia { get; set; }

        public string IDTransacaoPix { get; set; }

        public DateTime DataEmissao { get; set; }

        public bool Baixa { get; set; }

        public string TipoRetorno { get; set; }

        public DateTime? DataTarifa { get; set; }

        public DateTime? DataPagamentoBoleto { get; set; }

        public DateTime? DataCredito { get; set; }

        /// <summary>
        /// Takes the first non-null date in an order that depends on the title. For API:
        /// occurrence, boleto payment, credit, payment, tariff. For a write-off or tariff:
        /// occurrence, credit, payment, tariff. Otherwise: occurrence, credit, boleto payment,
        /// payment. Example: a file write-off with only DataTarifa set returns DataTarifa. A plain
        /// file title never falls back to DataTarifa, so it can yield null.
        /// </summary>
        public DateTime? DataFiltro
        {
            get
            {
                if (this.Layout == Layout.API)
                    return DataOcorrencia ?? (DataPagamentoBoleto ?? (DataCredito ?? (DataPagamento == null ? DataTarifa : DataPagamento)));
                else
                {
                    if (this.Baixa || this.Tarifa)
                        return DataOcorrencia ?? (DataCredito ?? (DataPagamento == null ? DataTarifa : DataPagamento));
                    else
                        return DataOcorrencia ?? (DataCredito ?? (DataPagamentoBoleto == null ? DataPagamento : DataPagamentoBoleto));
                }
            }
        }

        public decimal ValorPago { get; set; }

        public decimal ValorTitulo { get; set; }

        public decimal ValorRecebidoTitulo { get; set; }

        public bool Tarifa { get; set; }

        public int CodFinanceiroTitulos { get; set; }

        public int CodBancos { get; set; }

        public string Banco { get; set; }

        public Guid IDGuid { get; set; }

        public string NossoNumero { get; set; }

        public decimal ValorTarifa { get; set; }

        public string Cliente { get; set; }

        /// <summary>
        /// Left at zero for bank file and API returns.
        /// </summary>
        public int IntermediadorPagamentoIDTransacao { get; set; } //Só preenchar se for retorno intermediador PAGAMENTOS
    }
}
