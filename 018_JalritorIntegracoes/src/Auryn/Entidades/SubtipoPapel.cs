/*
 * Id and name pair that Imagens holds as its subtipoPapel.
 */
namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class SubtipoPapel
    {
        public int id { get; set; }
        public string nome { get; set; }
    }
}
