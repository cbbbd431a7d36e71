/*
 * One advanced pages option: an id plus nome and valor as text.
 */
namespace Jalritor.Integracoes.Auryn.Model
{
    class OpcionaisavancadoMiolo
    {
        public int id { get; set; }
        public string valor { get; set; }
        public string nome { get; set; }
    }
}
