/*
 * One error entry: numeric statusCode, error text and message text.
 */
namespace Jalritor.Integracoes.Auryn.Model
{
    class Error
    {
        public int statusCode { get; set; }
        public string error { get; set; }
        public string message { get; set; }
    }
}
