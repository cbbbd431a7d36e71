/*
 * Describes a product for e-commerce sync. It holds identity, texts, stock, prices, dimensions,
 * tax codes, warranty and marketplace fields. It also holds child lists of images, variants,
 * catalogs, prices and category ids, plus error messages and delete flags.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class Produto
    {
        /// <summary>
        /// Creates the five lists empty so entries can be added at once; NomesProdutosEcommerce is
        /// not created and stays null until assigned.
        /// </summary>
        public Produto()
        {
            Imagens = new List<ProdutoImagem>();
            Variantes = new List<ProdutoVariante>();
            Catalogos = new List<ProdutoCatalogo>();
            Precos = new List<ProdutoPreco>();
            Categorias = new List<int>();
        }

        public int Cod { get; set; }
        public int CodProdutosGrupos { get; set; }
        public string Nome { get; set; }
        public string Referencia { get; set; }
        public string PalavrasChaves { get; set; }
        public string Texto { get; set; }
        public bool Ativo { get; set; }

        public decimal QuantidadeEstoque { get; set; }
        public int TempoReposicao { get; set; }

        public decimal Preco { get; set; }
        public decimal PrecoPromocao { get; set; }

        public string CodigoBarra { get; set; }
        public decimal Peso { get; set; }
        public decimal Largura { get; set; }
        public decimal Altura { get; set; }
        public decimal Comprimento { get; set; }
        public List<int> Categorias { get; set; }

        public int QuantidadeVariantes { get; set; }
        public int CodigoGradeIntegracao { get; set; }

        public List<ProdutoImagem> Imagens { get; set; }
        public List<ProdutoVariante> Variantes { get; set; }
        public List<ProdutoCatalogo> Catalogos { get; set; }
        public List<ProdutoPreco> Precos { get; set; }

        /// <summary>
        /// Not created by the constructor, so null until assigned.
        /// </summary>
        public System.Collections.Generic.Dictionary<string, string> NomesProdutosEcommerce { get; set; }

        public int? CodProdutoGradeTipo { get; set; }

        public string Marca { get; set; }

        public int CodigoMarcaMagaZord { get; set; }

        public string CodigoCategoriasIntegracao { get; set; }

        public string TipoAnuncioIntegracao { get; set; }

        public string JsonAtributosCategoria { get; set; }

        public string StatusAnuncioIntegracao { get; set; }

        public int CodUnidadeMedida { get; set; }

        public string SiglaUnidadeMedida { get; set; }

        public string DescricaoUnidadeMedida { get; set; }

        public string UrlVideoProdutosECommerce { get; set; }

        public string NCM { get; set; }

        public string CEST { get; set; }

        public string Garantia { get; set; }

        public string Modelo { get; set; }

        public string ItensInclusos { get; set; }
        public string CodigoCategoriasIntegracaoAdicionais { get; set; }

        /// <summary>
        /// Nullable warranty fields, so null stays distinct from zero.
        /// </summary>
        public int? TipoGarantia { get; set; }

        public string TipoGarantiaPeriodo { get; set; }

        public int? TempoGarantia { get; set; }
        public bool? IntegrarApenasCatalogos { get; set; }

        public bool Excluir { get; set; }
        public bool ExcluirProdutoComMultiplasAssociacoes { get; set; }
        public string MensagemErro { get; set; }
        public string MensagemErroAnuncios { get; set; }
        public string MensagemErrosCatalogosMercadoLivre { get; set; }
        public string CodigoProdutoIntegracao { get; set; }
        public int CodProdutosEcommerce { get; set; }

        public override int GetHashCode()
        {
            // XORs the object's identity hash with Cod, e.g. identity hash 10 with Cod 3 gives 9.
            // Equals is not overridden, so two products with the same Cod still compare unequal
            // and usually hash apart. Changing Cod changes the hash, so don't change it while the
            // object is a key in a hashed collection.
            return base.GetHashCode() ^ Cod;
        }
    }
}
