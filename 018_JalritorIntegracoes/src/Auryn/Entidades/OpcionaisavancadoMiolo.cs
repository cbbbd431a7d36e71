/*
 * One advanced Miolo option: numeric id, name, and its value as text.
 */
namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class OpcionaisavancadoMiolo
    {
        public int id { get; set; }
        public string valor { get; set; }
        public string nome { get; set; }
    }
}
