/*
 * Code and description pair for a unit of measure.
 */
namespace Jalritor.Integracoes.Agrotoxicos.Entidades
{
    public class UnidadeMedida
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
    }
}
