/*
 * Holds one title/value text pair, both null until assigned.
 */
namespace Jalritor.NF_e.Danfe.ModelView
{
    public class MV_DanfeNFce_ComprovanteSenhaRetirada
    {
        public string Titulo { get; set; }
        public string Valor { get; set; }
    }
}
