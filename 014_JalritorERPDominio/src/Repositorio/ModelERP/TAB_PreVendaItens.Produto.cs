// Members of TAB_PreVendaItens that the product, price, sale and purchase rules read and write; the map
// leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_PreVendaItens
    {
        public int? CodRegrasPromocoesItemSemSaldo { get; set; }
        public int? CodUsuarios { get; set; }
        public bool? NaoValidarRegraPromocao { get; set; }
        public decimal? PercentualDescontoRegraPromocao { get; set; }
        public int? CodTabelaPreco { get; set; }
    }
}
