/*
 * An item reference: a numeric id and a type as text.
 */
namespace Jalritor.Integracoes.Auryn.Model
{
    class Item
    {
        public int id { get; set; }
        public string type { get; set; }
    }
}
