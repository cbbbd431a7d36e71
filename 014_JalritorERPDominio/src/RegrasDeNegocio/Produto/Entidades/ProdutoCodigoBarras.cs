/*
 * Result of a barcode lookup, combining product attributes with the barcode, LoteGrade, price
 * type, prices and quantity used for a sale.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Entidades
{
    public class ProdutoCodigoBarras
    {
        /// <summary>
        /// Setters are internal, so only code inside this assembly can fill the object, while other
        /// code can only read it.
        /// </summary>
        public int Cod { get; internal set; }

        public bool Ativo { get; internal set; }

        public string Referencia { get; internal set; }

        public int Grupo { get; internal set; }

        public string Descricao { get; internal set; }

        public bool PermiteAlterarDescricao { get; internal set; }

        public bool PermiteVendaFracionada { get; internal set; }

        public bool Servico { get; internal set; }

        public int? CodExterno { get; internal set; }

        public string UnidadeVenda { get; internal set; }

        public string CodigoBarra { get; internal set; }

        public string LoteGrade { get; internal set; }

        public int CodProdutosPrecosTipos { get; internal set; }

        public decimal PrecoCodigoBarraVenda { get; internal set; }

        /// <summary>
        /// Nullable, unlike PrecoCodigoBarraVenda, so a missing unit price can be told apart from a
        /// price of zero.
        /// </summary>
        public decimal? PrecoUnitarioVenda { get; internal set; }

        public decimal QuantidadeVenda { get; internal set; }

        public ProdutoCodigoBarras()
        {

        }
    }
}
