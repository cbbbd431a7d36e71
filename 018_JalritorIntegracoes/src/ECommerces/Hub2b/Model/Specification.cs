/*
 * A name and value pair with an integer type; Produto sends two of them, both with type 1.
 */
namespace Jalritor.Integracoes.ECommerces.Hub2b.Model
{
    class Specification
    {
        public string name { get; set; }

        public string value { get; set; }

        public int type { get; set; }
    }
}
