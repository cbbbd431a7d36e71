/*
 * A product as listed by Mercos, with its variants. Its ultima_alteracao is what MercosHelper.Get
 * reads to move to the next page.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Mercos.Model
{
    internal class ProdutoResponse
    {
        public ProdutoResponse()
        {
            // Starts empty, so a product with no variants in the JSON still has a list.
            produtos_grade = new List<GradeResponse>();
        }
        public int id { get; set; }
        public string codigo { get; set; }
        public string nome { get; set; }
        public string ultima_alteracao { get; set; }
        public bool excluido { get; set; }
        public List<GradeResponse> produtos_grade { get; set; }
    }

    /// <summary>
    /// A returned variant carries no id, only its code, exclusion flag and variation names.
    /// </summary>
    internal class GradeResponse
    {
        public string codigo { get; set; }
        public bool excluido { get; set; }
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
