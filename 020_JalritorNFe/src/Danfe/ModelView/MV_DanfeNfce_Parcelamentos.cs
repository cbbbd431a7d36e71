/*
 * Holds one installment row as strings only. The due date and value sit next to copies of the
 * issuer and note header fields, so each row carries that header data itself.
 */
namespace Jalritor.NF_e.Danfe.ModelView
{
    public class MV_DanfeNfce_Parcelamentos
    {
        public string ChaveAcesso { get; set; }
        public string NumeroNFCe { get; set; }
        public string Cliente { get; set; }
        public string Vencimento { get; set; }
        public string Valor { get; set; }
        public string RazaoSocialEmi { get; set; }
        public string CnpjEmi { get; set; }
        public string IeEmi { get; set; }
        public string EnderecoCompEmi { get; set; }
        public string TelefoneEmi { get; set; }
        public string DataHoraEmissao { get; set; }
        public string SerieNFCe { get; set; }
    }

}
