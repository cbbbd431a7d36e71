/*
 * Shape of a status plus a data object whose fields repeat those of Variant and add an ativo flag.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.MagaZord.Model
{
    class VariantInfo
    {
        public string status { get; set; }
        public Data data { get; set; }

    }
    class Data
    {
        public string nome { get; set; }
        public string codigo { get; set; }
        public bool ativo { get; set; }
        public string ean { get; set; }
        public List<Derivacao> derivacoes { get; set; }
        public List<int> lojas { get; set; }
    }
}
