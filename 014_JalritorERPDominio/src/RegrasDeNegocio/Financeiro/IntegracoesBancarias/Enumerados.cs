/*
 * Groups the enumerations that pick import sources, return-panel tabs, title search kinds and
 * return kinds for bank integration. They are nested in one class, so code refers to them as
 * Enumerados.TipoImportacao and so on.
 */
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias
{
    public class Enumerados
    {       
        public enum TipoImportacao
        {
            IntegracoesBancariasCNAB,
            IntegracoesBancariasFinnet,
            IntegracoesBancariasAPI,
            RotinasAutomaticasFinnet,
            RotinasAutomaticasAPI
        }
        public enum TipoPainelRetornos
        {
            Boletos,
            Tarifas,
            Manutencao
        }
        /// <summary>
        /// Unlike the other enums, values start at 1 and carry Description text, so a stored or
        /// cast number of 0 matches no member.
        /// </summary>
        public enum TipoPainelCobrancasRetornosManutencao
        {
            [Description("Boletos")]
            Boletos = 1,
            [Description("Tarifas")]
            Tarifas = 2,
            [Description("Outros Movimentos")]
            OutrosMovimentos = 3
        }

        public enum TipoPesquisaTitulos
        {
            TitulosBoletos,
            TitulosTarifas,
            TitulosAPIItau,
            TitulosOcorrencias,
            TitulosAPICaixa            
        }

        public enum TipoRetornos
        {
            Cobrancas,
            Pagamentos
        }
    }

}
