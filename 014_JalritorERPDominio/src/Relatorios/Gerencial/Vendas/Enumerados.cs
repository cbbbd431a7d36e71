using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas
{
    /// <summary>
    /// Option sets of the sales panel (Relatorios/Gerencial/Vendas); the panels of some tabs keep
    /// their own grid levels (Atividades, Cidades, Clientes).
    /// </summary>
    public class Enumerados
    {
        /// <summary>Columns of the panel: one per year, one per month, or each month beside the same month of the comparison year.</summary>
        public enum Agrupamento
        {
            [Description("Anual")]
            Anual = 1,
            [Description("Mensal")]
            Mensal = 2,
            [Description("Comparativo Mensal")]
            ComparativoMensal = 3
        }

        /// <summary>Tab of the panel whose rows the query groups.</summary>
        public enum PainelTela
        {
            Empresas = 0,
            Atividades = 1,
            Cidades = 2,
            Clientes = 3,
            Grafico = 4,
            Mapa = 5,
            Marcas = 6,
            Produtos = 7,
            Similaridade = 8,
            Vendedores = 9,
            CategoriasProdutos = 10
        }

        /// <summary>What the panel sums: the sale values, the quantities or the weights.</summary>
        public enum AnaliseProdutos
        {
            [Description("Valor")]
            Valor = 1,
            [Description("Quantidade")]
            Quantidade = 2,
            [Description("Peso")]
            Peso = 3
        }

        /// <summary>Weight summed when the panel analyses weights.</summary>
        public enum TipoPeso
        {
            [Description("Peso Líquido")]
            PesoLiquido = 1,
            [Description("Peso Bruto")]
            PesoBruto = 2
        }

        /// <summary>Cost the margin is worked out from: the average cost written on the notes or the commercial value.</summary>
        public enum TipoCusto
        {
            [Description("Custo Médio")]
            CustoMedioNota = 1,
            [Description("Valor Comercial")]
            ValorComercial = 2
        }
    }
}
