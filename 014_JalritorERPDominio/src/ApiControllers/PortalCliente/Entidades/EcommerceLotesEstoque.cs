/*
 * EcommerceLotesEstoque wraps a record count and LotesEstoque rows, each giving a product's
 * available stock by company and lot. LotesEstoqueFiltros carries the product and store codes used
 * to ask for them.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades
{
    public class EcommerceLotesEstoque
    {
        public EcommerceLotesEstoque()
        {
            // Starting empty lets callers add rows without a null check.
            ProdutosEstoque = new List<LotesEstoque>();
        }

        public int QuantidadeRegistros { get; set; }
        public List<LotesEstoque> ProdutosEstoque { get; set; }
    }

    public class LotesEstoque
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public int CodEmpresa { get; set; }
        public int Lote { get; set; }
        public decimal EstoqueDisponivel { get; set; }
        public string LoteGrade { get; set; }
    }

    public class LotesEstoqueFiltros
    {
        public int CodProduto { get; set; }
        public int CodECommerce { get; set; }
    }
}
