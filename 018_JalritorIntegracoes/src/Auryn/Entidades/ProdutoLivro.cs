/*
 * Book product: ids and names, size, quantity, string discounts and total, and its Miolo, Capa and
 * Estojo parts, all four created by the constructor so none starts null.
 */
namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class ProdutoLivro
    {
        public ProdutoLivro()
        {
            miolo = new Miolo();
            capa = new Capa();
            estojo = new Estojo();
            tamanho = new Tamanho();
        }
        public int CodProdutos { get; set; }
        public string tipo { get; set; }
        public string idProjeto { get; set; }
        public int idModelo { get; set; }
        public string nomeProjeto { get; set; }
        public string nomeModelo { get; set; }
        public bool isDetachedCase { get; set; }
        public Tamanho tamanho { get; set; }
        public int quantidade { get; set; }
        public string descontos { get; set; }
        public string valorTotal { get; set; }
        public Miolo miolo { get; set; }
        public Capa capa { get; set; }
        public Estojo estojo { get; set; }
        public string observacoes { get; set; }

        /// <summary>
        /// Untyped slot; nothing here sets it, so it is null until a caller assigns it.
        /// </summary>
        public object objetoProdutoLivro { get; set; }
    }
}
