/*
 * Feature identifier and title, as listed for one epic by RetornaFeature.
 */
using System.Web;

namespace Jalritor.Integracoes.AzureDevops.WorkItem.Entidades
{
    public class Feature
    {
        public int Codigo { get; set; }
        public string Descricao { get; set; }
    }
}
