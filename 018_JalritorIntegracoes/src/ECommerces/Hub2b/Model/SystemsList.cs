/*
 * One system from Setup/Systems. RetornaProdutos matches idSystem against a price entry's
 * salesChannel and uses logicalName as the marketplace segment of the SKU listing route. The
 * apiKeys and responsibilities arrays are nested details of each system.
 */
namespace Jalritor.Integracoes.ECommerces.Hub2b.Model
{
    class SystemsList
    {
        public int idSystem { get; set; }

        public string name { get; set; }

        public string logicalName { get; set; }

        public string logo { get; set; }

        public string type { get; set; }

        public Apikey[] apiKeys { get; set; }

        public Responsibility[] responsibilities { get; set; }
    }
    class Apikey
    {
        public string id { get; set; }

        public string description { get; set; }

        public int idSystem { get; set; }

        public string keyPosition { get; set; }
    }

    class Responsibility
    {
        public string type { get; set; }

        public string flow { get; set; }

        public string description { get; set; }

        public bool required { get; set; }
    }
}
