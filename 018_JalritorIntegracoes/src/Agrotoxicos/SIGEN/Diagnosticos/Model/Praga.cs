/*
 * One pest from the SIGEN search, holding its id and scientific name.
 */
namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Diagnosticos.Model
{
    internal class Praga
    {
        public int idPraga { get; set; }
        public string nmCientificoPraga { get; set; }
    }
}
