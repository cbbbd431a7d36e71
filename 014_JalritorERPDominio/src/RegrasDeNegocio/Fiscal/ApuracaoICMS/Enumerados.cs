/*
 * Three nested enums with explicit numeric values, each member carrying a Description attribute
 * that holds its display text.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS
{
    public class Enumerados
    {
        /// <summary>
        /// Numbering starts at 1, so the default value 0 matches no member.
        /// </summary>
        public enum Operacao
        {
            [Description("Venda")]
            Venda = 1,


            [Description("Devolução de Venda")]
            DevolucaoVenda = 2
        }

        /// <summary>
        /// Here 0 is Entradas, so an unset field reads as Entradas.
        /// </summary>
        public enum TipoValoresDiferencialAliquota
        {
            [Description("Entradas")]
            Entradas = 0,


            [Description("Saídas")]
            Saidas = 1,

            [Description("Todas")]
            Todas = 2
        }

        public enum IndicadorMovimentoFCP_DIFAL
        {
            [Description("Sem Operações")]
            SemOperacao = 0,


            [Description("Com Operações")]
            ComOperacao = 1
        }

    }
}
