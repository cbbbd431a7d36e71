/*
 * Holds a Forma/Valor text pair tagged with a ChaveAcesso string.
 */
namespace Jalritor.NF_e.Danfe.ModelView
{
    public class MV_DanfeNfce_FormaPag
    {
        public string ChaveAcesso { get; set; }
        public string Forma { get; set; }
        public string Valor { get; set; }
    }
}
