/*
 * Describes one service with text Codigo and Descricao, a long ID and the ObrigaValorACobrar flag.
 */
namespace Jalritor.Integracoes.Sigep.Entidades
{
    public class ServicosCartaoPostagem
    {
        public string Codigo { get; set; }
        public long ID { get; set; }
        public string Descricao { get; set; }
        public bool ObrigaValorACobrar { get; set; }
    }
}
