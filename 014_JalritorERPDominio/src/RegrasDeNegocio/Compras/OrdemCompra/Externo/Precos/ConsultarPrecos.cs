/*
 * Totals the externally entered prices for one external purchase-order access in a single database
 * query. Each price row is joined to its order item to get the quantity, and the rows are summed
 * into product value, discounts, IPI and ST.
 */
using System.Linq;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Externo.Precos.Entidades;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Externo.Precos {
    public class ConsultarPrecos {
        DataBaseEntities _db;
        /// <summary>
        /// With no context passed, the class creates and keeps its own DataBaseEntities, so a
        /// caller can pass in an existing one instead.
        /// </summary>
        public ConsultarPrecos(DataBaseEntities db = null) {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        public MV_ValorTotal CarregarValorTotal(int codOrdemCompraAcessoExterno) {
            // Missing quantities, discounts, IPI and ST count as zero, and IPI and ST apply to the
            // value after discounts. Example: unit 10, quantity 5, 10% plus 1 unit discount gives
            // products 50 and discounts (1+1)×5=10. With 5% IPI, that gives (50−10)×5/100=2.
            MV_ValorTotal mvValorTotalRetorno = _db.TAB_OrdemCompraPrecosExterno
                                                   .Join(_db.TAB_OrdemCompraItens,
                                                   preco => preco.CodOrdemCompraItens,
                                                   ocItens => ocItens.Cod,
                                                   (preco, ocItens) => new { preco, ocItens })
                                                   .Where(x => x.preco.CodOrdemCompraAcessoExterno == codOrdemCompraAcessoExterno)
                                                   .GroupBy(x => new { x.preco.CodOrdemCompraAcessoExterno }, x => new { x.preco, x.ocItens })
                                                   .Select(g => new MV_ValorTotal() {
                                                       ValorTotalProdutos = g.Sum(x => x.preco.ValorUnitario * (x.ocItens.Quantidade ?? 0)),
                                                       ValorTotalDescontos = g.Sum(x => ((x.preco.ValorUnitario * (x.preco.DescontoPercentual ?? 0)) / 100 + (x.preco.DescontoUnitario ?? 0)) * (x.ocItens.Quantidade ?? 0)),
                                                       ValorTotalIPI = g.Sum(x => ((x.preco.ValorUnitario * (x.ocItens.Quantidade ?? 0)) - (((x.preco.ValorUnitario * (x.preco.DescontoPercentual ?? 0)) / 100 + (x.preco.DescontoUnitario ?? 0)) * (x.ocItens.Quantidade ?? 0))) * (x.preco.IPI ?? 0) / 100),
                                                       ValorTotalST = g.Sum(x => ((x.preco.ValorUnitario * (x.ocItens.Quantidade ?? 0)) - (((x.preco.ValorUnitario * (x.preco.DescontoPercentual ?? 0)) / 100 + (x.preco.DescontoUnitario ?? 0)) * (x.ocItens.Quantidade ?? 0))) * (x.preco.ST ?? 0) / 100)
                                                   }).FirstOrDefault();

            // This is null when no price row for the code joins an item, since no group exists.
            return mvValorTotalRetorno;
        }
    }
}
