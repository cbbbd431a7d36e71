/*
 * Price-list reply for one SKU: totalObjects counts the listings and response holds one entry per
 * listing.
 */
using Evvavex.Util;


namespace Jalritor.Integracoes.ECommerces.Hub2b.Model
{
    class ListPrice
    {
        public int totalObjects { get; set; }
        public Response[] response { get; set; }        
        public class Response
        {
            public string sourceSKU { get; set; }

            public int idProduct { get; set; }

            /// <summary>
            /// Used as the route segment for disconnectsku and matched against
            /// SystemsList.idSystem.
            /// </summary>
            public int salesChannel { get; set; }

            public int storeId { get; set; }

            public int typeListing { get; set; }

            public float price { get; set; }

            public float listPrice { get; set; }

            public bool isFixed { get; set; }
        }        
    }
}
