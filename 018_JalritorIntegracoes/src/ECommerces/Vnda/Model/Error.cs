/*
 * JSON error body; Imagem treats error "not found" as already deleted.
 */
namespace Jalritor.Integracoes.ECommerces.Vnda.Model
{
    class Error
    {
        public string error { get; set; }
        public object errors { get; set; }
    }
}
