/*
 * Holds the identifiers used to confirm a TEF transaction: finishing code, fiscal document number,
 * acquirer network, NSU and card transaction id. The constructor's argument order differs from the
 * property order, with nsu fourth and idTransacaoCartao last, so callers must follow the
 * signature.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades
{
    class TransacaoConfirmacao
    {
        public TransacaoConfirmacao(string codigoFinalizacaoTransacaoCartao, string numeroDocumento, string redeAdquirente, string nsu, string idTransacaoCartao)
        {
            this.IDTransacaoCartao = idTransacaoCartao;
            this.CodigoFinalizacaoTransacaoCartao = codigoFinalizacaoTransacaoCartao;
            this.NumeroDocumento = numeroDocumento;
            this.RedeAdquirente = redeAdquirente;
            this.NSUCartao = nsu;
        }

        public string IDTransacaoCartao { get; set; }
        public string CodigoFinalizacaoTransacaoCartao { get; set; }
        public string NumeroDocumento { get; set; }
        public string RedeAdquirente { get; set; }
        public string NSUCartao { get; set; }
    }
}
