// The date a customer informed its stock: the sell-out stock API records it and the sell-out view
// reads it as the informed stock's date.
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelSellOut
{
    public partial class sellout_TAB_ProdutosEstoqueClientes
    {
        public DateTime? DataCriacao { get; set; }
    }
}
