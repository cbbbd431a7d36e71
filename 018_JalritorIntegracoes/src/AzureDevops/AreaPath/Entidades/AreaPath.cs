/*
 * Holds one area path: its full backslash path and the area's name.
 */
namespace Jalritor.Integracoes.AzureDevops.AreaPath.Entidades
{
    public class AreaPath
    {
        public string Valor { get; set; }
        public string Descricao { get; set; }
    }
}
