/*
 * A delivery: type and value as text, plus its Endereco.
 */
namespace Jalritor.Integracoes.Auryn.Model
{
    class Entrega
    {
        public string tipo { get; set; }
        public string valor { get; set; }
        public Endereco endereco { get; set; }
    }
}
