/*
 * Links a product price type to a company, and CodEmpresas is nullable, so a link may name no
 * company at all.
 */
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ProdutosPrecosTiposEmpresas
    {
        public int Cod { get; set; }
        public int CodProdutosPrecosTipos { get; set; }
        public Nullable<int> CodEmpresas { get; set; }

        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTipos { get; set; }
    }
}
