// The purchase assistant's filter, rows and session state.
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Relatorios.AuxiliarCompras.Entidades
{
    /// <summary>
    /// Filter of the purchase assistant: the companies whose sales and stock are read, up to five
    /// sales periods, optional product groups and brands, which stock is set against the sales,
    /// whether a minimum stock is suggested, and the product/company lines the user took out.
    /// </summary>
    public class FiltrosAuxiliarCompras
    {
        public List<int> CodEmpresas { get; set; } = new List<int>();
        public List<Periodo> Periodos { get; set; } = new List<Periodo>();
        public List<int> CodProdutosGrupos { get; set; } = new List<int>();
        public List<int> CodProdutosMarcas { get; set; } = new List<int>();
        public EstoqueAtualDisponivel EstoqueAtualDisponivel { get; set; } = EstoqueAtualDisponivel.Atual;
        public bool SugerirEstoqueMinimo { get; set; }
        public List<ProdutoExcluido> Excluidos { get; set; } = new List<ProdutoExcluido>();
    }

    /// <summary>
    /// A product line (product and company) taken out of the suggestion.
    /// </summary>
    public class ProdutoExcluido
    {
        public int CodProduto { get; set; }
        public int CodEmpresa { get; set; }
    }

    /// <summary>
    /// One product line of the assistant (per company when the general setting analyses by
    /// company; CodEmpresa 0 otherwise): the period columns (header labels in Periodo1..5, the
    /// quantities in ValoresPeriodo1..5), total and monthly average of the sales, stock, and the
    /// suggested purchase.
    /// </summary>
    public class MV_AuxiliarCompras
    {
        public int Cod { get; set; }
        public int CodEmpresa { get; set; }
        public string Empresa { get; set; }
        public string Referencia { get; set; }
        public string Descricao { get; set; }
        public string Marca { get; set; }
        public decimal QuantidadeProdutosEmbalagem { get; set; }
        public string Periodo1 { get; set; }
        public string Periodo2 { get; set; }
        public string Periodo3 { get; set; }
        public string Periodo4 { get; set; }
        public string Periodo5 { get; set; }
        public string ValoresPeriodo1 { get; set; }
        public string ValoresPeriodo2 { get; set; }
        public string ValoresPeriodo3 { get; set; }
        public string ValoresPeriodo4 { get; set; }
        public string ValoresPeriodo5 { get; set; }
        public decimal TotalVendas { get; set; }
        public decimal MediaGeral { get; set; }
        public decimal Estoque { get; set; }
        public decimal EstoqueMinimoSugerido { get; set; }
        public decimal SugestaoCompra { get; set; }
        public decimal CustoReposicao { get; set; }
    }

    /// <summary>
    /// What the assistant's screen keeps in the session between posts: whether every line is to be
    /// checked.
    /// </summary>
    public class JsonDadosSessao
    {
        public bool MarcarTodos { get; set; }
    }
}
