/*
 * Body of the image upload POST: the file URL plus the variant ids the image applies to.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Vnda.Model
{
    class ImageRequest
    {
        public ImageRequest()
        {
            variant_ids = new List<int>();
        }

        public string file_url { get; set; }
        public List<int> variant_ids { get; set; }
    }
}
