/*
 * Holds one promotion rule: the codes it targets, an active flag, a date range and a minimum
 * quantity, with an optional item count, percentage or unit discount, and maximum term.
 */
using System;

namespace Evvavex.RegrasPromocoes.Entidades
{
    public class Regras
    {
        public int Cod { get; set; }
        public int? CodProdutosGrupos { get; set; }
        /// <summary>
        /// Product, price-type and brand codes start at 0 rather than null, while the group code
        /// starts null, so a new rule can tell these apart.
        /// </summary>
        public int? CodProdutos { get; set; } = 0;
        public int? CodProdutosPrecosTipos { get; set; } = 0;
        public int? CodProdutosMarcas { get; set; } = 0;
        public bool Ativo { get; set; }
        public DateTime DataInicial { get; set; }
        public DateTime DataFinal { get; set; }
        public decimal QuantidadeMinima { get; set; }
        public int? QuantidadeItensPromocionais { get; set; }
        public decimal? PercentualDescontoUnitario { get; set; }
        public decimal? ValorDescontoUnitario { get; set; }
        public int? PrazoMaximo { get; set; }
        public bool ConsiderarRegraPorProduto { get; set; }
    }
}
