/*
 * Carries the header and totals for one sale receipt: the emitter, the consumer, the document
 * identity, the QR and barcode images, and the summed amounts and messages. Item, payment and
 * installment rows are separate types that repeat ChaveAcesso.
 */
namespace Jalritor.SAT.Extrato.ModelView
{
    public class MV_ExtratoCfe
    {
        public byte[] LogoContribuinte { get; set; }

        /// <summary>
        /// The QR code is raw image bytes, whereas the barcode for the key is held as a string.
        /// </summary>
        public byte[] ImagemQR { get; set; }

        public string ImagemCodigoBarrasChave { get; set; }

        public string RazaoSocialEmi { get; set; }

        public string RazaoSocialCons { get; set; }

        public string NomeFantasia { get; set; }

        public string CnpjEmi { get; set; }

        public string IeEmi { get; set; }

        public string ImEmi { get; set; }

        public string EnderecoCompEmi { get; set; }

        public string EnderecoCompCons { get; set; }

        public string TelefoneEmi { get; set; }

        public string NumeroCfe { get; set; }

        public string DataHoraEmissao { get; set; }

        public string EnderecoEletronicoConsulta { get; set; }

        public string ChaveAcesso { get; set; }

        public string SiteConsulta { get; set; }

        public string CnpjCpfConsumidor { get; set; }

        /// <summary>
        /// Item count and the main totals are preformatted strings.
        /// </summary>
        public string QtdTotalItens { get; set; }

        public string ValorTotal { get; set; }

        public string ValorTotalBruto { get; set; }

        public string ValorTotalTrib { get; set; }

        public string InfoComplementares { get; set; }

        public string DataHoraAut { get; set; }

        /// <summary>
        /// Discount, freight and other charges are decimals, unlike the string totals above, so
        /// they still need formatting wherever they are displayed.
        /// </summary>
        public decimal ValorDesconto { get; set; }

        public decimal ValorFrete { get; set; }

        public decimal ValorDespesas { get; set; }

        public string MensagemFisco { get; set; }

        public string NumeroSerieSat { get; set; }
    }
}
