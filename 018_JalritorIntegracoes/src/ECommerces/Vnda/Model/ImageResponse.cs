/*
 * Reply to an image upload; Imagem stores 1 when id is missing.
 */
namespace Jalritor.Integracoes.ECommerces.Vnda.Model
{
    class ImageResponse
    {
        public int? id { get; set; }
        public string url { get; set; }
    }
}
