// Members of TAB_PedidosItens that the product, price, sale and purchase rules read and write; the map
// leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_PedidosItens
    {
        public int? CodRegrasPromocoesItemSemSaldo { get; set; }
        public bool? NaoValidarRegraPromocao { get; set; }
        public decimal? PercentualDescontoRegraPromocao { get; set; }
        public decimal? ValorDescontoUnitario { get; set; }
        public int? CodProdutosPrecosTipos { get; set; }
    }
}
