/*
 * A grid type record with an integer Cod and a Nome.
 */
namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class GradeTipoIntegrada
    {
        public int Cod { get; set; }
        public string Nome { get; set; }

    }
}
