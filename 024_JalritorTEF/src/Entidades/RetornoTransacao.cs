/*
 * Holds the fields parsed from a TEF response file and carries them from
 * ArquivoResposta.LerArquivo into Transacao. Transacao reads the status, card data and receipt
 * sizes from it and passes it by ref to MontarImpresao. Its constructor sets defaults that
 * Transacao relies on when a response leaves a field out.
 */
using System.Text;

namespace Jalritor.TEF.Entidades
{
    internal class RetornoTransacao
    {
        public RetornoTransacao()
        {
            // Receipt buffers start empty rather than null, so text can be appended to them
            // without checks.
            ComprovanteViaUnica = new StringBuilder();
            ComprovanteReduzido = new StringBuilder();
            ComprovanteCliente = new StringBuilder();
            ComprovanteEstabelecimento = new StringBuilder();
            // Defaulting to RequerConfirmacao makes Administrativa and Cancelamento send a CNF
            // unless the parsed response sets another status. Installments default to 1, and the
            // identifier defaults to empty, which keeps field 013-000 out of CNF requests.
            StatusConfirmacao = Enumerados.StatusConfirmacao.RequerConfirmacao;
            QuantidadeParcelas = 1;
            IDTransacaoCartao = string.Empty;
        }

        public string Comando { get; set; }
        public string Identificacao { get; set; }
        public string DocumentoFiscal { get; set; }
        public decimal ValorTotal { get; set; }
        public int Moeda { get; set; }
        public string EntidadeCliente { get; set; }
        public string IdentificadorCliente { get; set; }
        public string Status { get; set; }
        public string RedeArquirente { get; set; }
        /// <summary>
        /// Two brand codes are kept. Venda copies the Sitef one for Sitef and the Linx one for
        /// Linx.
        /// </summary>
        public string CodBandeiraCartaoSitef { get; set; }
        public string CodBandeiraCartaoLinx { get; set; }

        public Enumerados.StatusConfirmacao StatusConfirmacao { get; set; }
        public string NomeCartaoAdministradora { get; set; }
        public string CodigoFinalizacaoTransacaoCartao { get; set; }
        public string IDTransacaoCartao { get; set; }
        public string NSUCartao { get; set; }
        public Enumerados.TipoCartao TipoCartao { get; set; }
        public int QuantidadeParcelas { get; set; }
        public string MensagemOperador { get; set; }
        public StringBuilder ComprovanteViaUnica { get; set; }
        public StringBuilder ComprovanteReduzido{ get; set; }
        public StringBuilder ComprovanteCliente { get; set; }
        public StringBuilder ComprovanteEstabelecimento { get; set; }
        public string DataTransacao { get; set; }
        public string HoraTransacao { get; set; }

        /// <summary>
        /// Nullable, so a missing field (null) is told apart from 0. Transacao treats only an
        /// explicit 0 as meaning there is no receipt.
        /// </summary>
        public int? ViasComprovante { get; set; }
        public int? TamanhoViaUnica { get; set; }
        public int? TamanhoViaCliente { get; set; }
        public int? TamanhoViaEstabelecimento { get; set; }
        public int? TamanhoCupomReduzido { get; set; }

    }
}
