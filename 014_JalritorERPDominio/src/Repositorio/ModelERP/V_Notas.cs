/*
 * Flat settable record for one item line of Notas. It holds identifiers, descriptive texts for the
 * company, client, city, sellers, product and operation nature, and the monetary and tax amounts
 * for that line. Each row carries both CodNotas and CodNotasItens. Only CodNotas, CodNotasItens,
 * CodEmpresas, CodClientes, DataEmissao and NumeroNota are non-nullable. Every other property,
 * texts included, may be null, so code that aggregates these rows must deal with nulls before it
 * sums them.
 */
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class V_Notas
    {
        public V_Notas()
        {

        }

        /// <summary>
        /// Three-state flag that is null when unset, in addition to true or false.
        /// </summary>
        public System.Nullable<bool> Tipo { get; set; }

        public int CodNotas { get; set; }

        public int CodNotasItens { get; set; }

        public int CodEmpresas { get; set; }

        public string Empresa { get; set; }

        public System.DateTime DataEmissao { get; set; }

        /// <summary>
        /// Declared as Int64, so numbers beyond the int range fit.
        /// </summary>
        public Int64 NumeroNota { get; set; }

        public int CodClientes { get; set; }

        public string Cliente { get; set; }

        public Nullable<int> CodCidades { get; set; }

        public string Cidade { get; set; }

        public string Estado { get; set; }

        public Nullable<int> CodVendedor { get; set; }

        public string Vendedor { get; set; }

        /// <summary>
        /// A second, optional seller slot next to CodVendedor, with its own Vendedor-style text.
        /// </summary>
        public Nullable<int> CodVendedorAuxiliar { get; set; }

        public string VendedorAuxiliar { get; set; }

        public Nullable<int> CodProdutos { get; set; }

        public string Produto { get; set; }

        public Nullable<int> CodProdutosGrupos { get; set; }

        public Nullable<decimal> PesoLiquidoProduto { get; set; }

        public string NivelGrupo { get; set; }

        public Nullable<int> CodCategorias { get; set; }

        public Nullable<int> CodNaturezaOperacao { get; set; }

        public string Natureza { get; set; }

        /// <summary>
        /// The five Nullable&lt;bool&gt; flags from here to AquisicaoServicos are separate
        /// properties, and the class does nothing to stop more than one from being set.
        /// </summary>
        public Nullable<bool> VendaMercadorias { get; set; }

        public Nullable<bool> CompraMercadorias { get; set; }

        public Nullable<bool> DevolucaoNotaOrigem { get; set; }

        public Nullable<bool> PrestacaoServicos { get; set; }

        public Nullable<bool> AquisicaoServicos { get; set; }

        public Nullable<decimal> QuantidadeLiquida { get; set; }

        public Nullable<int> CodCulturas { get; set; }

        /// <summary>
        /// Valor, CustoMedio and ValorMedioComercial each have a separate Devolucao counterpart,
        /// and this class computes no net figure from them.
        /// </summary>
        public Nullable<decimal> Valor { get; set; }

        public Nullable<decimal> ValorDevolucao { get; set; }

        public  Nullable<decimal> CustoMedio { get; set; }

        public Nullable<decimal> CustoMedioDevolucao { get; set; }

        public Nullable<decimal> ValorMedioComercial { get; set; }

        public Nullable<decimal> ValorMedioComercialDevolucao { get; set; }

        public Nullable<decimal> ValorTotalDescontoFinanceiro { get; set; }

        /// <summary>
        /// The tax amounts from here to the end are all Nullable&lt;decimal&gt;, so summing them
        /// needs a default such as GetValueOrDefault.
        /// </summary>
        public Nullable<decimal> ValorICM { get; set; }

        public Nullable<decimal> ValorICMSSN { get; set; }

        public Nullable<decimal> ValorPis { get; set; }

        public Nullable<decimal> ValorCofins { get; set; }

        public Nullable<decimal> ValorISSQN { get; set; }

        public Nullable<decimal> ValorIRRF { get; set; }

        public Nullable<decimal> ValorINSS { get; set; }

        public Nullable<decimal> ValorCSLL { get; set; }

        public Nullable<decimal> ValorDiferencialAliquota { get; set; }

        public Nullable<decimal> ValorFCP { get; set; }

        public Nullable<decimal> ValorFCPICMS { get; set; }
    }
}
