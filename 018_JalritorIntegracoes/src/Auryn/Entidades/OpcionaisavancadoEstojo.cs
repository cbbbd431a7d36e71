/*
 * One advanced Estojo option: numeric id, name, and its value as text.
 */
namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class OpcionaisavancadoEstojo
    {
        public int id { get; set; }
        public string valor { get; set; }
        public string nome { get; set; }
    }
}
