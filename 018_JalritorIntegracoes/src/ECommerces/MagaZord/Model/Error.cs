/*
 * JSON error body: a message plus a list of error strings.
 */
namespace Jalritor.Integracoes.ECommerces.MagaZord.Model
{
    class Error
    {
        public string message { get; set; }

        public string[] errors { get; set; }
    }
}
