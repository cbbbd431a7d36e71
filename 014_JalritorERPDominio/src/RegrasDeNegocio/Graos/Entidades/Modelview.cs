/*
 * Plain data holders for the grain module. Their only logic is MV_Filtros' constructor; the other
 * classes carry whatever their users set, with no defaults beyond the language's and no checks.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using Evvavex.Util;
using Jalritor.Util;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Entidades
{
    public class MV_Filtros
    {
        /// <summary>
        /// Every list filter starts empty rather than null, so callers can Add to it or test Count
        /// without a null check. The setters are public, so a caller can still assign null.
        /// </summary>
        public MV_Filtros()
        {
            CodEmpresas = new List<int>();
            CodCulturasTiposGrao = new List<int>();
            CodClientes = new List<int>();
            Safras = new List<string>();
            CodNaturezasOperacao = new List<int>();
            CodProdutosGrupos = new List<int>();
            CodArmazemDeposito = new List<int>();
            CodArmazemDepositante = new List<int>();
        }

        /// <summary>
        /// Single-value filters use int, so an unset code reads as 0.
        /// </summary>
        public int CodProdutos { get; set; }

        /// <summary>
        /// Dates are kept as strings; this class does not fix their format.
        /// </summary>
        public string DataInicial { get; set; }

        public string DataFinal { get; set; }

        public List<int> CodArmazemDeposito { get; set; }

        public List<int> CodArmazemDepositante { get; set; }

        public bool FiltraNotaPorRomaneio { get; set; }

        public List<int> CodCulturasTiposGrao { get; set; }

        public List<int> CodEmpresas { get; set; }

        public List<int> CodClientes { get; set; }

        public List<int> CodNaturezasOperacao { get; set; }

        public List<int> CodProdutosGrupos { get; set; }

        public List<string> Safras { get; set; }

        public int CodClientesCategoria { get; set; }
    }

    /// <summary>
    /// The Peso fields are int and hold whole values only; every other total is decimal.
    /// </summary>
    public class MV_Movimentos
    {
        public decimal CompraFixar { get; set; }

        public decimal CompraFixarDevolucao { get; set; }

        public int PesoArmazenagem { get; set; }

        public int PesoArmazenagemDevolucao { get; set; }

        public int PesoArmazenagemDevolucaoVariavel { get; set; }

        public int PesoLimpeza { get; set; }

        public int PesoSecagem { get; set; }

        public int PesoQuebra { get; set; }

        public int PesoFrete { get; set; }

        public decimal Compra { get; set; }

        public decimal DevolucaoCompras { get; set; }

        public decimal Venda { get; set; }

        public decimal DevolucaoVenda { get; set; }

        public decimal TransferenciaEmpresaEntrada { get; set; }

        public decimal TransferenciaEmpresaSaida { get; set; }

        public decimal QuebraEstoque { get; set; }

        public decimal SobraEstoque { get; set; }

        public decimal DepositoProducaoPropria { get; set; }

        public decimal TransferenciaEmpresaEntradaProprio { get; set; }

        public decimal TransferenciaEmpresaSaidaProprio { get; set; }
    }

    /// <summary>
    /// Every member is a string that stays null until the caller sets it.
    /// </summary>
    public class MV_TabelasAlias
    {
        public string TabEmp { get; set; }
        public string TabProd { get; set; }
        public string TabSafra { get; set; }
        public string TabData { get; set; }
        public string TabData2 { get; set; }
        public string TabDataAtualizacaoEstoque { get; set; }
        public string TabClientes { get; set; }
        public string TabNaturezaOperacao { get; set; }
        public string TabCulturasTiposGrao { get; set; }
        public string TabClientesCategoria { get; set; }
    }

    /// <summary>
    /// Both percentages are decimals, with no range enforced here.
    /// </summary>
    public class MV_PercentuaisMedidorUmidade
    {
        public decimal PercentualUmidade { get; set; }

        public decimal PercentualPH { get; set; }
    }

    /// <summary>
    /// Quantidade and both status fields are nullable, so a missing value reads as null rather than
    /// 0; Cod is not nullable.
    /// </summary>
    public class MV_BaixaCreditosRoyaltiesRalsarexRomaneio
    {
        public int Cod { get; set; }

        public string IDBaixaCreditosRoyaltiesRalsarex { get; set; }

        public int? Quantidade { get; set; }

        public byte? Status { get; set; }

        public byte? StatusBaixaCreditosRoyaltiesRalsarex { get; set; }
    }

    /// <summary>
    /// SaldoPenhor, SaldoContrato, SaldoVendaDireta, SaldoBloqueado, SaldoRomaneio and
    /// SaldoAutorizacao are int. Saldo, SaldoGeral, Deposito, CompraFixar, Devolucao, Comprado and
    /// PesoSaco are decimal.
    /// </summary>
    public class MV_SaldoProdutos
    {
        public int CodProdutos { get; set; }

        public string ProdutoDescricao { get; set; }

        public decimal PesoSaco { get; set; }

        public int CodCulturas { get; set; }

        public string Cultura { get; set; }

        public decimal Deposito { get; set; }

        public decimal CompraFixar { get; set; }

        public decimal Devolucao { get; set; }

        public decimal Comprado { get; set; }

        public int SaldoPenhor { get; set; }

        public int SaldoContrato { get; set; }

        public int SaldoVendaDireta { get; set; }

        public int SaldoBloqueado { get; set; }

        public decimal Saldo { get; set; }

        public int SaldoRomaneio { get; set; }

        public int SaldoAutorizacao { get; set; }

        public decimal SaldoGeral { get; set; }
    }

    /// <summary>
    /// Edit is a plain flag that defaults to false.
    /// </summary>
    public class MV_GraosMedidorUmidade
    {
        public bool Edit { get; set; }

        public int Cod { get; set; }

        public string Descricao { get; set; }
    }
}
