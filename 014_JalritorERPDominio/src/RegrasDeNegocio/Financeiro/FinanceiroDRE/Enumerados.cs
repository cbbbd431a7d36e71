using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.FinanceiroDRE
{
    public class Enumerados
    {
        /// <summary>
        /// Values are explicit, so reordering members keeps each number.
        /// </summary>
        public enum TipoAgrupamentoDRE
        {
            [Description("Período")]
            Periodo = 0,

            [Description("Por Mês")]
            PorMes = 1,

            [Description("Por Ano")]
            PorAno = 2
        }

        /// <summary>
        /// TAB_Notas.Tipo: 0 is an incoming invoice, as the other rules' SQL reads it (nt.Tipo = 0).
        /// </summary>
        public enum TipoNotaFiscal
        {
            Entrada = 0
        }

        /// <summary>
        /// TAB_FinanceiroDreContas.Regime. No code or script here fixes the numbers: they follow the
        /// order the statement first names them, from 0 as the other enums here start.
        /// </summary>
        public enum TipoRegimeDRE
        {
            [Description("Competência")]
            Competencia = 0,

            [Description("Caixa")]
            Caixa = 1
        }

        /// <summary>
        /// The expense kinds of TAB_ContabilidadePlanoContas.TipoDespesa, whose balance is outflows less
        /// inflows. The indicator SQL fixes that column's codes: 0 variable costs, 1 fixed costs,
        /// 2 outside the result, 3 and 4 revenue, 5 financial costs, 6 expenses, 7 investments. The
        /// statement's kinds take the expense codes in the order it names them (0, 1, 5, 6, 7), so
        /// that no revenue code reads as an expense.
        /// </summary>
        public enum TipoDespesaDRE
        {
            [Description("Custo/Despesa Variável")]
            CustoDespesaVariavel = 0,

            [Description("Despesa Administrativa")]
            DespesaAdministrativa = 1,

            [Description("Despesa com Vendas")]
            DespesaComVendas = 5,

            [Description("Despesa Operacional")]
            DespesaOperacional = 6,

            [Description("Demais Despesas")]
            DespesaDemaisDespesas = 7
        }

        /// <summary>
        /// TAB_FinanceiroDreItens.TipoCusto: which cost column an item of the statement sums. No code or
        /// script here fixes the numbers: they follow the order the statement names them, from 0.
        /// </summary>
        public enum TipoCustoItemDre
        {
            [Description("Importada")]
            Importada = 0,

            [Description("Custo Médio")]
            CustoMedio = 1,

            [Description("Custo Reposição")]
            CustoReposicao = 2,

            [Description("Comercial")]
            Comercial = 3,

            [Description("Médio Comercial")]
            MedioComercial = 4
        }
    }

    /// <summary>
    /// Client codes (SessionUser.CodigoCliente) that a rule treats apart. 1000 is the code the other
    /// rules single out as the house installation (homologation slips, developer-only errors).
    /// </summary>
    public enum EnumCodigoClienteFixo
    {
        EmpresaJalvoTro = 1000
    }
}
