/*
 * Body for the team iterations request, holding the iteration identifier.
 */
namespace Jalritor.Integracoes.AzureDevops.Sprint.Model
{
    class AddIterationTeam
    {
        public string id { get; set; }
    }
}
