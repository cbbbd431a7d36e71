/*
 * Holds the data for one NFC-e print as settable properties: issuer and consumer identity, number,
 * series, access key, protocol, totals and free text. Images are byte arrays and most amounts are
 * preformatted strings, and no property is validated or derived from another.
 */
namespace Jalritor.NF_e.Danfe.ModelView
{
    public class MV_DanfeNfce
    {
        /// <summary>
        /// Both images are raw bytes, null until set, and nothing checks that they hold a valid
        /// image.
        /// </summary>
        public byte[] LogoContribuinte { get; set; }
        public byte[] ImagemQR { get; set; }
        public string RazaoSocialEmi { get; set; }
        public string RazaoSocialCons { get; set; }
        public string CnpjEmi { get; set; }
        public string IeEmi { get; set; }
        public string ImEmi { get; set; }
        public string EnderecoCompEmi { get; set; }
        public string EnderecoCompCons { get; set; }
        public string TelefoneEmi { get; set; }
        public string NumeroNFCe { get; set; }
        public string SerieNFCe { get; set; }
        public string DataHoraEmissao { get; set; }
        public string EnderecoEletronicoConsulta { get; set; }
        public string ChaveAcesso { get; set; }
        public string SiteConsulta { get; set; }
        public string ProtocoloAut { get; set; }
        public string CnpjCpfConsumidor { get; set; }
        public string QtdTotalItens { get; set; }
        public string ValorTotal { get; set; }
        public string ValorTotalBruto { get; set; }
        public string ValorTotalTrib { get; set; }
        public string InfoComplementares { get; set; }
        public string DataHoraAut { get; set; }
        /// <summary>
        /// This defaults to false when it is never set.
        /// </summary>
        public bool EmContingencia { get; set; }
        public string Via { get; set; } 

        /// <summary>
        /// Unlike the string totals above, these three amounts are decimals that start at zero.
        /// </summary>
        public decimal ValorDesconto { get; set; }
        public decimal ValorFrete { get; set; }
        public decimal ValorDespesas { get; set; }
        public string MensagemFisco { get; set; }
    }
}
