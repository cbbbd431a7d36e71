/*
 * Links CodProdutos to CodAplicacoes; both keys are nullable and no navigation properties are
 * declared.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_ProdutosAplicacoes
    {
        public int Cod { get; set; }
        public Nullable<int> CodProdutos { get; set; }
        public Nullable<int> CodAplicacoes { get; set; }
    }
}
