using System.Collections.Generic;
using Jalritor.Util;
using Telerik.Web.UI;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas
{
    /// <summary>
    /// Filter of the sales panel (Relatorios/Gerencial/Vendas) as posted by its screen. The Cod*
    /// texts hold comma-separated codes, the Codigos* lists codes, and the plain names (Empresas,
    /// Clientes ...) what the printed filter lines show. Dates are dd/MM/yyyy texts. The lists
    /// start empty (empty: no filter).
    /// </summary>
    public class MV_FiltrosConsultas
    {
        public MV_FiltrosConsultas()
        {
            CodigosClientes = new List<int>();
            CodigosFornecedores = new List<int>();
            CodigosProdutos = new List<int>();
            CodigosComponentes = new List<int>();
            CodigosProdutosMarcas = new List<int>();
            CodGerentes = new List<int>();
            CodClientesCategorias = new List<int>();
            CodProdutosCategorias = new List<int>();
            Clientes = new List<string>();
            Fornecedores = new List<string>();
            Produtos = new List<string>();
            Componentes = new List<string>();
            ProdutosMarcas = new List<string>();
            ClienteTipoPessoa = "A";
        }

        #region Painel
        public Enumerados.PainelTela PainelTela { get; set; }
        public Enumerados.Agrupamento Agrupamento { get; set; }
        public Enumerados.AnaliseProdutos AnaliseProdutos { get; set; }
        public Enumerados.TipoPeso TipoPeso { get; set; }
        public Enumerados.TipoCusto TipoCusto { get; set; }
        /// <summary>Grid level opened (the panel's own NivelGrid values).</summary>
        public int NivelGrid { get; set; }
        /// <summary>Code of the line opened, whose children the query returns ("" or "0" for the first level).</summary>
        public string CodigoAgrupamento { get; set; }
        public string DataInicial { get; set; }
        public string DataFinal { get; set; }
        public int AnoComparacao { get; set; }
        /// <summary>Revenue the lines' shares are worked out from when the panel is opened below its first level.</summary>
        public decimal Faturamento { get; set; }
        public bool ConsiderarDevolucoes { get; set; }
        public bool ConsiderarDescontoFinanceiro { get; set; }
        public bool AgruparClientesGrupoEconomico { get; set; }
        public bool MostrarTelefoneCliente { get; set; }
        public bool MostrarVendasGruposProdutosUsuarioAcesso { get; set; }
        public int CodUsuarioFuncionario { get; set; }
        #endregion

        #region Filtros
        public string CodEmpresas { get; set; }
        public string Empresas { get; set; }
        /// <summary>SQL condition on nt.CodEmpresas limiting to the user's companies, used when no company is chosen.</summary>
        public string FiltroEmpresasUsuario { get; set; }
        /// <summary>SQL condition (starting with And) limiting to the operation types the user may see.</summary>
        public string FiltroNaturezasUsuario { get; set; }
        public List<int> CodigosClientes { get; set; }
        public List<string> Clientes { get; set; }
        public int CodClientesSituacao { get; set; }
        public string ClienteSituacao { get; set; }
        /// <summary>"F" people, "J" companies, "A" both.</summary>
        public string ClienteTipoPessoa { get; set; }
        public string CodClientesTipologias { get; set; }
        public string ClientesTopologias { get; set; }
        public int CodClientesAtividadeFiscal { get; set; }
        public string ClienteAtividadeFiscal { get; set; }
        public List<int> CodClientesCategorias { get; set; }
        public List<int> CodigosFornecedores { get; set; }
        public List<string> Fornecedores { get; set; }
        public string CodProdutosGrupos { get; set; }
        public string ProdutosGrupos { get; set; }
        public List<int> CodigosProdutosMarcas { get; set; }
        public List<string> ProdutosMarcas { get; set; }
        public List<int> CodigosProdutos { get; set; }
        public List<string> Produtos { get; set; }
        public List<int> CodigosComponentes { get; set; }
        public List<string> Componentes { get; set; }
        public List<int> CodProdutosCategorias { get; set; }
        public int CodCulturas { get; set; }
        public string Cultura { get; set; }
        public string CodFuncionarios { get; set; }
        public string Funcionarios { get; set; }
        public string CodVendedores { get; set; }
        public string CodVendedoresAuxiliares { get; set; }
        public List<int> CodGerentes { get; set; }
        public string Gerentes { get; set; }
        #endregion

        #region Impressao
        public string ColunaOrdenacao { get; set; }
        public TreeListSortOrder DirecaoOrdenacao { get; set; }
        public ModoImpressao ModoImpressao { get; set; }
        public bool Exportar { get; set; }
        #endregion
    }
}
