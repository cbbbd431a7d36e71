/*
 * Carries a Pix charge lookup result; the string Status and the StatusPix enum are set
 * independently.
 */
namespace Jalritor.Integracoes.Bancos.Entidades
{
    public class ConsultarCobrancaPixRetorno
    {
        public string Status { get; set; }
        
        public string Txid{ get; set; }

        public Util.StatusPix StatusPix { get; set; }

        public string E2eid { get; set; }

        public decimal Valor { get; set; }
    }
}
