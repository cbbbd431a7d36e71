/*
 * Internal book product shape; miolo, capa and estojo are plain objects rather than typed parts,
 * and with no constructor tamanho and those three start null.
 */
namespace Jalritor.Integracoes.Auryn.Model
{
    class ProdutoLivro
    {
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
        /// <summary>
        /// Typed object, so these three accept any value.
        /// </summary>
        public object miolo { get; set; }
        public object capa { get; set; }
        public object estojo { get; set; }
        public string observacoes { get; set; }
    }
}
