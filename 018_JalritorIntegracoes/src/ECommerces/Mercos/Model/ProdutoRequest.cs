/*
 * Product body sent to Mercos, with its variant (grade) entries in produtos_grade.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Mercos.Model
{
    internal class ProdutoRequest
    {
        public string codigo { get; set; }
        public string nome { get; set; }
        public decimal preco_tabela { get; set; }
        public decimal saldo_estoque { get; set; }
        public string observacoes { get; set; }
        public string codigo_ncm { get; set; }
        public decimal peso_bruto { get; set; }
        public decimal largura { get; set; }
        public decimal altura { get; set; }
        public decimal comprimento { get; set; }
        public string unidade { get; set; }
        public int? categoria_id { get; set; }
        public bool ativo { get; set; }
        public bool excluido { get; set; }
        /// <summary>
        /// Each GradeRequest is one variant of the product, with its own code, state and variation
        /// names.
        /// </summary>
        public List<GradeRequest> produtos_grade { get; set; }
    }

    internal class GradeRequest
    {
        public GradeRequest()
        {
            itens_variacoes_nomes = new List<Dictionary<string, string>>();
        }
        /// <summary>
        /// Nullable, so an entry can be sent without an id.
        /// </summary>
        public int? id { get; set; }
        public string codigo { get; set; }
        public bool excluido { get; set; }
        public bool ativo { get; set; }
        /// <summary>
        /// Starts empty, so a variant without variations serializes as an empty list rather than
        /// null.
        /// </summary>
        public List<Dictionary<string, string>> itens_variacoes_nomes { get; set; }

        /* EXEMPLO DE FORMATO DE DICIONARIO ACIMA
          [
              {
                "Tamanho": "P"
              },
              {
                "Cor": "Preto"
              },
              {
                "Sabor": "Morango"
              }
          ]
        */
    }
}
