/*
 * Fields kept from the iteration reply: the numeric id as text, and the identifier.
 */
namespace Jalritor.Integracoes.AzureDevops.Sprint.Model
{
    class IterationResponse
    {
        public string id { get; set; }
        public string identifier { get; set; }
    }
}
