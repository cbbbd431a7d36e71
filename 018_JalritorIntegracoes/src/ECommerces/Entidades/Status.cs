/*
 * A status as a string Id with its description.
 */
namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class Status
    {
        public string Id { get; set; }
        public string Descricao { get; set; }


    }
}
