/*
 * Body sent by Grade.Post; both fields hold the grade's DescricaoGrade.
 */
namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Model
{
    internal class PostGradeRequest
    {
        public string nome { get; set; }
        public string nome_visivel { get; set; }
    }
}
