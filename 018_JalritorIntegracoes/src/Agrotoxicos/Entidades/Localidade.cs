/*
 * Holds a locality as a numeric code and a description.
 */
namespace Jalritor.Integracoes.Agrotoxicos.Entidades
{
    public class Localidade
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
    }
}
