/*
 * Shape of each product item deserialized from the authorized-products reply. RetornaProdutos
 * reads every field except codMapa to build the product description.
 */
using Newtonsoft.Json;

namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Produtos.Model
{
    class Agrotoxicos
    {
        public int id { get; set; }
        public string nome { get; set; }
        public string codMapa { get; set; }
        public string fabricante { get; set; }
        public string embalagem { get; set; }
        public string tipoEmbalagem { get; set; }
        public float volume { get; set; }
        public string unidade { get; set; }
    }
}
