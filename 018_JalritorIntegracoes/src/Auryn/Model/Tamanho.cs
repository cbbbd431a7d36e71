/*
 * Internal id and name pair held by Model Produto and ProdutoLivro.
 */
namespace Jalritor.Integracoes.Auryn.Model
{
    class Tamanho
    {
        public int id { get; set; }
        public string nome { get; set; }
    }
}
