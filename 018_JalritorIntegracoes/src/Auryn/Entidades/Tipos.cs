/*
 * Id, name and text value; subtipos is an untyped object array, null until set.
 */
namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class Tipos
    {
        public int id { get; set; }
        public string nome { get; set; }
        public string valor { get; set; }
        public object[] subtipos { get; set; }
    }
}
