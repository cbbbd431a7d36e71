/*
 * Holds the values bound to a cancellation receipt: the emitter's identity, the customer, the
 * cancelled sale's number, date and total, and images for both the cancelled and the cancelling
 * document.
 */
namespace Jalritor.SAT.Extrato.ModelView
{
    public class MV_ExtratoCancelamentoCfe
    {
        public byte[] LogoContribuinte { get; set; }

        /// <summary>
        /// The QR images are byte arrays, while the matching barcode fields are strings.
        /// </summary>
        public byte[] ImagemQRCancelado { get; set; }

        public string ImagemCodigoBarrasChaveCancelado { get; set; }

        public byte[] ImagemQRCancelamento { get; set; }

        public string ImagemCodigoBarrasChaveCancelamento { get; set; }

        public string RazaoSocialEmi { get; set; }

        public string RazaoSocialCons { get; set; }

        public string NomeFantasiaEmi { get; set; }

        public string EnderecoCompEmi { get; set; }

        public string TelefoneEmi { get; set; }

        public string CnpjEmi { get; set; }

        public string IeEmi { get; set; }

        public string ImEmi { get; set; }

        public string NumeroCfe { get; set; }

        /// <summary>
        /// The date and total are strings, so any formatting has to happen before assignment.
        /// </summary>
        public string DataHoraEmissao { get; set; }

        public string SiteConsulta { get; set; }

        public string CnpjCpfConsumidor { get; set; }

        public string ValorTotal { get; set; }

        /// <summary>
        /// The key of the cancelling document, kept separate from the barcode data of the cancelled
        /// one.
        /// </summary>
        public string ChaveAcessoCancelamento { get; set; }

        public string NumeroSerieSat { get; set; }
    }
}
