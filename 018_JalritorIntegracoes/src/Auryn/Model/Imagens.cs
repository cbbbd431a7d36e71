/*
 * One image of a print item: size, quantity, border flag, paper type and subtype, all copied by
 * RetornaItemImpressao.
 */
namespace Jalritor.Integracoes.Auryn.Model
{
    class Imagens
    {
        public Tamanho tamanho { get; set; }
        public int quantidade { get; set; }
        public bool temBorda { get; set; }
        public TipoPapel tipoPapel { get; set; }
        public SubtipoPapel subtipoPapel { get; set; }
    }
}
