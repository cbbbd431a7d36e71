/*
 * A grid record with an integer Cod, a NomeVisivel and a Nome.
 */
namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class GradeIntegrada
    {
        public int Cod { get; set; }
        public string NomeVisivel { get; set; }
        public string Nome { get; set; }

    }
}
