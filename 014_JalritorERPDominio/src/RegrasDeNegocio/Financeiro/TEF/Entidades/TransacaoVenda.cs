#region Using
#endregion
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades
{
    internal class TransacaoVenda
    {
        /// <summary>
        /// Sale data serialized as the payload of the request to the terminal. The installment
        /// count defaults to 0.
        /// </summary>
        public TransacaoVenda(decimal valor, string numeroDocumento, int numeroParcelasCondicaoPagamento = 0)
        {
            Valor = valor;
            NumeroDocumento = numeroDocumento;
            NumeroParcelasCondicaoPagamento = numeroParcelasCondicaoPagamento;
        }

        public decimal Valor { get; set; }
        public string NumeroDocumento { get; set; }
        public int NumeroParcelasCondicaoPagamento { get; set; }
    }
}
