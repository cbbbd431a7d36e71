/*
 * Epic identifier and title, as listed by RetornaEpics.
 */
using System.Web;

namespace Jalritor.Integracoes.AzureDevops.WorkItem.Entidades
{
    public class Epic
    {
        public int Codigo { get; set; }
        public string Descricao { get; set; }
    }
}
