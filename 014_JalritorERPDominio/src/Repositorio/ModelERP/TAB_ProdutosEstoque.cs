/*
 * Holds one stock record for a product within a company, optionally tied to a client. Each record
 * carries lot, serial number, stock type, quantity figures, several cost figures with their
 * previous values, acquisition and change dates, and a storage location. Navigation properties
 * link it to the client, company, product and vehicle-detail rows. TAB_ProdutosEstoqueMap maps it
 * to the TAB_ProdutosEstoque table keyed by Cod, along with its column types and the
 * vehicle-details relationship.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.Collections.Generic;
    
    public class TAB_ProdutosEstoque
    {
        /// <summary>
        /// Starts the vehicle-details collection empty, so code can add to it on a new instance
        /// without a null check; a HashSet ignores a second add of the same object.
        /// </summary>
        public TAB_ProdutosEstoque()
        {
            this.TAB_ProdutosVeiculosDetalhes = new HashSet<TAB_ProdutosVeiculosDetalhes>();
        }
    
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public Nullable<int> CodClientes { get; set; }
        public int CodProdutos { get; set; }
        public string Lote { get; set; }
        public string NumeroSerie { get; set; }
        public Nullable<byte> TipoEstoque { get; set; }
        public Nullable<decimal> EstoqueAnterior { get; set; }
        public Nullable<decimal> EstoqueAtual { get; set; }
        public Nullable<decimal> EstoqueMinimo { get; set; }
        public Nullable<decimal> EstoqueMaximo { get; set; }
        public Nullable<decimal> CustoAnterior { get; set; }
        public Nullable<decimal> Custo { get; set; }
        public Nullable<decimal> CustoMedioAnterior { get; set; }
        public Nullable<decimal> CustoMedio { get; set; }
        public Nullable<decimal> CustoBaseAVista { get; set; }
        public Nullable<System.DateTime> DataCustoBaseAVista { get; set; }
        public Nullable<decimal> CustoCotacaoBruto { get; set; }
        public Nullable<decimal> CustoCotacaoIPI { get; set; }
        public Nullable<decimal> CustoCotacaoICMS { get; set; }
        public Nullable<decimal> CustoCotacaoFrete { get; set; }
        public Nullable<decimal> CustoCotacaoLiquido { get; set; }
        public Nullable<decimal> CustoCotacaoVariacao { get; set; }
        public Nullable<System.DateTime> DataAquisicao { get; set; }
        public string LocalEstoque { get; set; }
        public Nullable<System.DateTime> DataUltimaAlteracao { get; set; }
    
        /// <summary>
        /// These navigations are virtual, so Entity Framework proxies can load the related rows on
        /// first access when lazy loading is enabled.
        /// </summary>
        public virtual TAB_Clientes TAB_Clientes { get; set; }
        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual TAB_Produtos TAB_Produtos { get; set; }
        public virtual ICollection<TAB_ProdutosVeiculosDetalhes> TAB_ProdutosVeiculosDetalhes { get; set; }
    }
}
