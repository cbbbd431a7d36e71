/*
 * A value and its unit, both kept as strings.
 */
namespace Jalritor.Integracoes.ECommerces.Entidades
{
   public class ValorUnidade
    {
        public string Valor { get; set; }
        public string Unidade { get; set; }
    }
}
