/*
 * Entity Framework entity for one product line of a service order, holding quantity, prices,
 * discounts, promotion-rule data and audit dates. Its key columns sit beside virtual navigations
 * to the order, product, employee, status and promotion rules. Three child collections hold the
 * line's deliveries, components and compositions. The class computes nothing, so totals are stored
 * exactly as written.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Data.Entity.Spatial;
    using Jalritor.Util;
    
    public class TAB_OrdensServicosNewProdutos
    {
        /// <summary>
        /// The child collections start as empty HashSets, so code can add deliveries, components or
        /// compositions to a new line without null checks before it is saved.
        /// </summary>
        public TAB_OrdensServicosNewProdutos()
        {
            this.TAB_OrdensServicosNewProdutosEntregas = new HashSet<TAB_OrdensServicosNewProdutosEntregas>();
            this.TAB_OrdensServicosNewProdutosComponentes = new HashSet<TAB_OrdensServicosNewProdutosComponentes>();
            this.TAB_OrdensServicosNewProdutosComposicoes = new HashSet<TAB_OrdensServicosNewProdutosComposicoes>();
        }
    
        /// <summary>
        /// With DatabaseGeneratedOption.None the database does not assign Cod, so it must be set
        /// before insert, and two new lines with the same Cod clash as keys.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.None)]
        public int Cod { get; set; }
        public Nullable<int> Item { get; set; }
        public Nullable<int> CodOrdensServicosNew { get; set; }
        public Nullable<int> CodProdutos { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
        public Nullable<decimal> Quantidade { get; set; }
        public Nullable<decimal> ValorUnidade { get; set; }
        /// <summary>
        /// No property here derives ValorTotal from Quantidade, ValorUnidade or the discount
        /// fields, and each of these is stored independently.
        /// </summary>
        public Nullable<decimal> ValorTotal { get; set; }
        public string DescricaoProdutos { get; set; }
        public Nullable<decimal> PercentualDesconto { get; set; }
        public Nullable<int> CodProdutosPrecosTipos { get; set; }
        public Nullable<int> CodFuncionarios { get; set; }
        public string ObservacaoItens { get; set; }
        public string ObservacoesNF { get; set; }
        public Nullable<int> CodNotas { get; set; }
        public string Complemento { get; set; }
        public Nullable<System.DateTime> DataUltimaAlteracao { get; set; }
        public Nullable<bool> PrecoMinimoLiberado { get; set; }
        public Nullable<int> CodOrdensServicosNewStatus { get; set; }
        public Nullable<decimal> ValorOrcado { get; set; }
        public Nullable<decimal> ValorCusto { get; set; }
        public Nullable<System.DateTime> DataCriacao { get; set; }
        public Nullable<decimal> PrecoTabela { get; set; }
        public Nullable<int> CodRegrasPromocoes { get; set; }
        public Nullable<decimal> PercentualDescontoRegraPromocao { get; set; }
        public Nullable<decimal> ValorDescontoUnitarioRegraPromocao { get; set; }
        public Nullable<bool> NaoValidarRegraPromocao { get; set; }
        public Nullable<int> CodRegrasPromocoesItemSemSaldo { get; set; }
    
        /// <summary>
        /// Virtual navigations let EF6 proxies load these related rows lazily when lazy loading is
        /// enabled.
        /// </summary>
        public virtual TAB_Funcionarios TAB_Funcionarios { get; set; }
        public virtual TAB_OrdensServicosNew TAB_OrdensServicosNew { get; set; }
        public virtual TAB_OrdensServicosNewStatus TAB_OrdensServicosNewStatus { get; set; }
        public virtual TAB_Produtos TAB_Produtos { get; set; }
        public virtual TAB_RegrasPromocoes TAB_RegrasPromocoes { get; set; }
        /// <summary>
        /// This navigation and TAB_RegrasPromocoes both point to the same entity type, one for each
        /// of the two promotion-rule key columns, so the pairing cannot be inferred from the type
        /// alone.
        /// </summary>
        public virtual TAB_RegrasPromocoes TAB_RegrasPromocoes_ItemSemSaldo { get; set; }
        public virtual ICollection<TAB_OrdensServicosNewProdutosEntregas> TAB_OrdensServicosNewProdutosEntregas { get; set; }
        public virtual ICollection<TAB_OrdensServicosNewProdutosComponentes> TAB_OrdensServicosNewProdutosComponentes { get; set; }
        public virtual ICollection<TAB_OrdensServicosNewProdutosComposicoes> TAB_OrdensServicosNewProdutosComposicoes { get; set; }
    }
}
