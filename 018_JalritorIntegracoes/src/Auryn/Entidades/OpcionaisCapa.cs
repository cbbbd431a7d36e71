/*
 * Fixed set of Capa options, each a string value; the property names keep accented letters and
 * run-together words, so code that matches them by name has to spell them exactly this way.
 */
namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class OpcionaisCapa
    {
        public string Acabamento { get; set; }
        public string Cantoneiras { get; set; }
        public string CapaAlmofadada { get; set; }
        public string GravaçãoaLasernaFrente { get; set; }
        public string GravaçãoaLasernoVerso { get; set; }
        public string JanelaAcrílica10x10cmcentralizada { get; set; }
        public string OpçãodeMadeiraparaacapa { get; set; }
        public string RevestimentodoDorsoeContracapa { get; set; }
    }
}
