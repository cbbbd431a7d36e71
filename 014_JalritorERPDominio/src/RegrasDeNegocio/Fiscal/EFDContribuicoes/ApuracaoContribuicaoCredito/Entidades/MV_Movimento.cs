/*
 * Flat row for one invoice item's PIS/COFINS movement, keyed by CodNotas and CodNotasItens, with
 * its register, credit code, base, rate, value, CST, gross revenue and account. The contribution
 * code is normalised on read, so rows whose codes differ only by leading zeros report the same
 * value.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades
{
    public class MV_Movimento
    {
        private string _codigoContribuicao;

        public int CodNotas { get; set; }
        public int CodNotasItens { get; set; }
        public string Registro { get; set; }
        public TipoPISCOFINS TipoPisCofins { get; set; }
        public int CodigoCredito { get; set; }

        /// <summary>
        /// Stores whatever text is set; on read, a non-empty value goes through ConversorHelper.Int
        /// and is formatted "00", so a value read as 1 gives "01", while null or empty is returned
        /// unchanged.
        /// </summary>
        public string CodigoContribuicao
        {
            get
            {
                if (!string.IsNullOrEmpty(_codigoContribuicao))
                    return ConversorHelper.Int(_codigoContribuicao).ToString("00");
                else return _codigoContribuicao;
            }
            set { _codigoContribuicao = value; }
        }

        public decimal BaseCalculo { get; set; }
        public decimal Aliquota { get; set; }
        public decimal Valor { get; set; }
        public string NaturezaReceita { get; set; }
        public string NaturezaBaseCalculoCredito { get; set; }
        public int CST { get; set; }
        public decimal ReceitaBruta { get; set; }
        public string CodigoConta { get; set; }
    }

}
