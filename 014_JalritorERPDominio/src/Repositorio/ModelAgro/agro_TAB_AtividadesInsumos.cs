/*
 * Data model row for a product used in an activity. It holds the quantity, an optional cost, and
 * keys plus navigation references to the activity, company, product and user.
 */
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    public partial class agro_TAB_AtividadesInsumos
    {
        public int Cod { get; set; }
        public Nullable<int> CodEmpresas { get; set; }
        public Nullable<int> CodProdutos { get; set; }
        public Nullable<int> CodAtividades { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
        /// <summary>
        /// Not nullable, so an unset quantity is 0 rather than null.
        /// </summary>
        public decimal Quantidade { get; set; }
        public Nullable<decimal> ValorCusto { get; set; }

        public virtual agro_TAB_Atividades agro_TAB_Atividades { get; set; }
        public virtual Repositorio.ModelERP.TAB_Empresas TAB_Empresas { get; set; }
        public virtual Repositorio.ModelERP.TAB_Produtos TAB_Produtos { get; set; }
        public virtual Repositorio.ModelERP.TAB_Usuarios TAB_Usuarios { get; set; }
    }
}
