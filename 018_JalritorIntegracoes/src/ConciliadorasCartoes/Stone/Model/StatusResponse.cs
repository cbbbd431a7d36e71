/*
 * Access status reply; currentAccessStatus is compared with "Allowed".
 */
namespace Jalritor.Integracoes.ConciliadorasCartoes.Stone.Model
{
    internal class StatusResponse
    {
        public string currentAccessStatus { get; set; }
    }
}
