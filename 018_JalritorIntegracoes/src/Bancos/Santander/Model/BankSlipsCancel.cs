/*
 * Body for a Santander slip write-off request, and the covenant, bank number and message returned
 * for it.
 */
namespace Jalritor.Integracoes.Bancos.Santander.Model
{
    class BankSlipsCancel
    {
        public string covenantCode { get; set; }
        public string bankNumber { get; set; }
        public string operation { get; set; }
    }

    class BankSlipsCancelResponse
    {
        public string covenantCode { get; set; }
        public string bankNumber { get; set; }
        public string message { get; set; }
    }
}
