/*
 * Text values of a cover's options, parsed from the cover JSON; RetornaItemLivro copies all eight
 * onto the returned book's cover.
 */
namespace Jalritor.Integracoes.Auryn.Model
{
    class OpcionaisCapa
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
