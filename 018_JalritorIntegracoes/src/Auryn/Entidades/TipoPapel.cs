/*
 * Id and name pair that Imagens holds as its tipoPapel.
 */
namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class TipoPapel
    {
        public int id { get; set; }
        public string nome { get; set; }
    }
}
