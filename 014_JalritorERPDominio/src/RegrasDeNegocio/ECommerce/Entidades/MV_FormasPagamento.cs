namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Entidades
{
    /// <summary>
    /// One payment method of the store: the bank and card brand it is received with.
    /// </summary>
    public class MV_FormasPagamento
    {
        public int Cod { get; set; }

        public int CodEcommerce { get; set; }

        public int? CodBancos { get; set; }

        public int? CodBandeirasCartao { get; set; }
    }
}
