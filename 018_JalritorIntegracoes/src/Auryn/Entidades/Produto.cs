/*
 * One generic product: code, project and model ids and names, Tamanho, quantity, discounts and
 * total as strings, an untyped sku, a Tipos list and notes.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class Produto
    {
        /// <summary>
        /// Presets tamanho and tipos so neither starts null.
        /// </summary>
        public Produto()
        {
            tamanho = new Tamanho();
            tipos = new List<Tipos>();
        }
        public int CodProdutos { get; set; }
        public string tipo {get;set;}
        public string idProjeto {get;set;}
        public int idModelo {get;set;}
        public string nomeProjeto {get;set;}
        public string nomeModelo {get;set;}
        public Tamanho tamanho {get;set;}
        public int quantidade {get;set;}
        public string descontos {get;set;}
        public string valorTotal {get;set;}
        public object sku {get;set;}
        public List<Tipos> tipos {get;set;}
        public string observacoes {get;set;}
    }
}
