/*
 * Document payload shape with a numeric folder id, a name and the file as a string.
 */
namespace Jalritor.Integracoes.PlugSign.Documentos.Model
{
    public class Documento
    {
        public int folder { get; set; }
        public string name { get; set; }
        public string file { get; set; }
    }

}
