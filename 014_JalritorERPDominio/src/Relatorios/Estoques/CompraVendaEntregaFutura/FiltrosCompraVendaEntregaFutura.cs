using System;
using System.Collections.Generic;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.CompraVendaEntregaFutura
{
    /// <summary>
    /// Filters of the future-delivery purchases/sales report (RemessaEntregaFutura). Each code list
    /// goes with the names the filter caption prints.
    /// </summary>
    [Serializable]
    public class FiltrosCompraVendaEntregaFutura
    {
        public List<int> CodEmpresas { get; set; }
        public List<string> Empresas { get; set; }

        public List<int> CodClientes { get; set; }
        public List<string> Clientes { get; set; }

        public List<int> CodProdutosGrupos { get; set; }
        public List<string> ProdutosGrupos { get; set; }

        public List<int> CodProdutos { get; set; }
        public List<string> Produtos { get; set; }

        public int? CodProdutosMarcas { get; set; }
        public string ProdutosMarca { get; set; }

        public int? CodFornecedores { get; set; }
        public string Fornecedor { get; set; }

        public List<int> CodVendedores { get; set; }
        public List<string> Vendedor { get; set; }

        public int? CodVendedoresAuxiliar { get; set; }
        public string VendedorAuxiliar { get; set; }

        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }

        /// <summary>
        /// Number of the original purchase or sale invoice; when given, the period may be left out.
        /// </summary>
        public long? NumeroNota { get; set; }

        public TipoCompraVenda TipoCompraVenda { get; set; }

        public bool MostrarResumoProdutos { get; set; }

        public ModoImpressao ModoImpressao { get; set; }

        public FiltrosCompraVendaEntregaFutura()
        {
            CodEmpresas = new List<int>();
            Empresas = new List<string>();
            ModoImpressao = ModoImpressao.PDF;
        }
    }
}
