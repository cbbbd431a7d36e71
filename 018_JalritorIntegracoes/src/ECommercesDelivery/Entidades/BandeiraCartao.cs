/*
 * Card-brand record holding a numeric code, a description and an active flag.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class BandeiraCartao
    {
        public bool Ativo { get; set; }
        public int CodBandeiraCartao { get; set; }
        public string Descricao { get; set; }
    }
}
