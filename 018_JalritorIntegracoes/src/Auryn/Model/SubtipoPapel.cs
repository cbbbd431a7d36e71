/*
 * Internal id and name pair, same shape as the Entidades SubtipoPapel.
 */
namespace Jalritor.Integracoes.Auryn.Model
{
    class SubtipoPapel
    {
        public int id { get; set; }
        public string nome { get; set; }
    }
}
