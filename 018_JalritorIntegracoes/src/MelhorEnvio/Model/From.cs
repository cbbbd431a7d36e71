/*
 * Origin postal code sent in the request's from object.
 */
namespace Jalritor.Integracoes.MelhorEnvio.Model
{
    class From
    {
        public string postal_code { get; set; }
    }
}
