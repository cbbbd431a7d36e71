/*
 * Row model for a bank webhook: target URL, API token code, active flag, PIX QR code duration for
 * pre-sale orders, PIX time limit and an Edit flag.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Webhooks.Entidades
{
    public class MV_Webhooks
    {
        public bool Ativo { get; set; }
        public bool Edit { get; set; }
        public int Cod { get; set; }
        public int CodBancos { get; set; }
        public string UrlWebhook { get; set; }
        public decimal TempoDuracaoQRCodePixPedidosPreVenda { get; set; }
        public int CodTokenAPI { get; set; }
        public string HorarioLimitePix { get; set; }
    }
}
