/*
 * One row of the query result. Amounts and dates arrive as strings, and Consultar converts them.
 */
namespace Jalritor.Integracoes.Bancos.Sicredi.Model
{
    class ConsultaResponse
    {
        public string seuNumero { get; set; }

        public string nossoNumero { get; set; }

        public string nomePagador { get; set; }

        public string valor { get; set; }

        /// <summary>
        /// Mapped to Valor; valor is mapped to ValorAtual.
        /// </summary>
        public string valorLiquidado { get; set; }

        public string dataEmissao { get; set; }

        public string dataVencimento { get; set; }

        public string dataLiquidacao { get; set; }

        public string situacao { get; set; }
    }
}
