/*
 * Four Miolo options, each held as a string; CapaAlmofadada also appears in OpcionaisCapa.
 */
namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class OpcionaisMiolo
    {
        public string FolhadeRosto { get; set; }
        public string AcabamentoFolhasInternas { get; set; }
        public string Lateral { get; set; }
        public string CapaAlmofadada { get; set; }
    }
}
