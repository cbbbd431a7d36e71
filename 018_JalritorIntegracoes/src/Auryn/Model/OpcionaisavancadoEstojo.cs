/*
 * One advanced case option: an id plus nome and valor as text.
 */
namespace Jalritor.Integracoes.Auryn.Model
{
    class OpcionaisavancadoEstojo
    {
        public int id { get; set; }
        public string valor { get; set; }
        public string nome { get; set; }
    }
}
