/*
 * Internal id and name pair, same shape as the Entidades TipoPapel.
 */
namespace Jalritor.Integracoes.Auryn.Model
{
    class TipoPapel
    {
        public int id { get; set; }
        public string nome { get; set; }
    }
}
