/*
 * Id and name pair; Produto, ProdutoLivro and Imagens each hold one.
 */
namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class Tamanho
    {
        public int id { get; set; }
        public string nome { get; set; }
    }
}
