/*
 * Text values of the pages' four options, all copied by RetornaItemLivro.
 */
namespace Jalritor.Integracoes.Auryn.Model
{
    class OpcionaisMiolo
    {
        public string FolhadeRosto { get; set; }
        public string AcabamentoFolhasInternas { get; set; }
        public string Lateral { get; set; }
        public string CapaAlmofadada { get; set; }


    }
}
