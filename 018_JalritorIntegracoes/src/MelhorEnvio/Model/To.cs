/*
 * Destination postal code sent in the request's to object.
 */
namespace Jalritor.Integracoes.MelhorEnvio.Model
{
    class To
    {
        public string postal_code { get; set; }
    }
}
