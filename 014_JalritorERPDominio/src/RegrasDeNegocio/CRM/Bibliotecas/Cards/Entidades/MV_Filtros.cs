/*
 * Filter for listing library cards: client account, quantity, activity register type, four product
 * levels, two flags that limit activities to the selected client or item, and an information
 * origin.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Bibliotecas.Cards.Entidades
{
    public class MV_Filtros
    {
        public MV_Filtros()
        {


        }

        public Int32 CodContas { get; set; }

        public Int32 Quantidade { get; set; }

        public Int32 CodAtividadesTiposCadastro { get; set; }

        public Int32 CodProdutos { get; set; }

        public Int32 CodProdutosItem { get; set; }

        public Int32 CodProdutosSubItem { get; set; }

        public Int32 CodProdutosItemQuartoNivel { get; set; }

        public Boolean ListarAtividadesSomenteClienteSelecionado { get; set; }

        public Boolean ListarAtividadesSomenteItemSelecionado { get; set; }

        public Int32 OrigemInformacao { get; set; }

}
}
