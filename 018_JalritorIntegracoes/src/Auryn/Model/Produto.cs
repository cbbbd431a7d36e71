/*
 * Internal product shape mirroring the Entidades Produto minus CodProdutos; the constructor
 * presets tipos and tamanho so both start non-null.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Auryn.Model
{
    class Produto
    {
        public Produto()
        {
            tipos = new List<Tipos>();
            tamanho = new Tamanho();
        }
        public string tipo { get; set; }
        public string idProjeto { get; set; }
        public int idModelo { get; set; }
        public string nomeProjeto { get; set; }
        public string nomeModelo { get; set; }
        public Tamanho tamanho { get; set; }
        public int quantidade { get; set; }
        public string descontos { get; set; }
        public string valorTotal { get; set; }
        /// <summary>
        /// Typed object, so it accepts any value, null included.
        /// </summary>
        public object sku { get; set; }
        public List<Tipos> tipos { get; set; }
        public string observacoes { get; set; }
    }
}
