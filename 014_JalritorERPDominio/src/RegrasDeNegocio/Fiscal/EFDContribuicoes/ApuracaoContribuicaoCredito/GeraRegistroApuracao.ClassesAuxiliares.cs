/*
 * Adds to the partial GeraRegistroApuracao a guard that stops the calculation when stored balance,
 * retention, payroll, cooperative exclusion or adjustment rows lack a matrix company, and nested
 * holder types for amounts, prior balances and preset code groups. The guard reads the shared _db
 * context and the _anoMes period field, so both must be set before it is called. The nested
 * classes hold data only, apart from defaults and code lists filled in their constructors.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito
{
    public partial class GeraRegistroApuracao
    {
        #region [METODOS PRIVADOS]


        /// <summary>
        /// Checks six tables in a fixed order and throws RegraDeNegocioException at the first one
        /// holding a row whose CodEmpresasMatriz is 0 or null. Only that first message reaches the
        /// caller, so later tables go unchecked until it is resolved. A matrix code of 0 counts as
        /// missing, the same as null.
        /// </summary>
        private void VerificaSaldosAjustesSemMatriz()
        {
            // The two balance tables compare AnoMes <= _anoMes. Any row not later than the current
            // period is checked, so an old balance row without a matrix blocks the current run
            // even if current rows are complete.
            if (_db.TAB_EFDContribuicoesSaldosCreditos.Where(x => x.AnoMes <= _anoMes && (x.CodEmpresasMatriz == 0 || x.CodEmpresasMatriz == null)).Count() > 0)
                throw new RegraDeNegocioException("Existem registros de saldo de créditos sem a Empresa Matriz informada!");

            if (_db.TAB_EFDContribuicoesSaldosValoresRetidosFonte.Where(x => x.AnoMes <= _anoMes && (x.CodEmpresasMatriz == 0 || x.CodEmpresasMatriz == null)).Count() > 0)
                throw new RegraDeNegocioException("Existem registros de saldo de valores retidos na fonte sem a Empresa Matriz informada!");

            // From here on the filter is AnoMes == _anoMes, so rows of other periods in these four
            // tables never cause an error.
            if (_db.TAB_EFDContribuicoesM350.Where(x => x.AnoMes == _anoMes && (x.CodEmpresasMatriz == 0 || x.CodEmpresasMatriz == null)).Count() > 0)
                throw new RegraDeNegocioException("Existem registros da folha de salário sem a Empresa Matriz informada para este período!");

            if (_db.TAB_EFDContribuicoesExclusaoBaseCooperativa.Where(x => x.AnoMes == _anoMes && (x.CodEmpresasMatriz == 0 || x.CodEmpresasMatriz == null)).Count() > 0)
                throw new RegraDeNegocioException("Existem registros de exclusão da base de cálculo de cooperativas sem a Empresa Matriz informada para este período!");

            if (_db.TAB_EFDContribuicoesM110M510.Where(x => x.AnoMes == _anoMes && (x.CodEmpresasMatriz == 0 || x.CodEmpresasMatriz == null)).Count() > 0)
                throw new RegraDeNegocioException("Existem registros de ajustes de créditos sem a Empresa Matriz informada para este período!");

            if (_db.TAB_EFDContribuicoesM220M620.Where(x => x.AnoMes == _anoMes && (x.CodEmpresasMatriz == 0 || x.CodEmpresasMatriz == null)).Count() > 0)
                throw new RegraDeNegocioException("Existem registros de ajustes de contribuição sem a Empresa Matriz informada para este período!");
        }

        #endregion

        #region [Classes]
        /// <summary>
        /// Pairs a general and a specific exclusion amount; both default to 0 when not set.
        /// </summary>
        public class MV_ExclusaoBase
        {
            public decimal ValorExclusaoGeral { get; set; }
            public decimal ValorExclusaoEspecifico { get; set; }
        }

        public class MV_AjustesContribuicao
        {
            /// <summary>
            /// A new instance counts as a reduction unless IndicadorAjuste is set explicitly, so an
            /// increase must be assigned on purpose.
            /// </summary>
            public IndicadorAjusteEFDContribuicoes IndicadorAjuste { get; set; } = IndicadorAjusteEFDContribuicoes.Reducao;
            public decimal Valor { get; set; }
        }

        /// <summary>
        /// ValorCredito is nullable, so a credit with no stored value stays distinct from a zero
        /// credit.
        /// </summary>
        public class MV_CreditosAnteriores
        {
            public int Codigo { get; set; }
            public int AnoMes { get; set; }
            public int CodigoCredito { get; set; }
            public decimal? ValorCredito { get; set; }
        }

        public class TributadoNaoTributado
        {
            /// <summary>
            /// Fills nine codes, each joining a 1xx number with the 2xx number that has the same
            /// last two digits, e.g. 101.201 through 109.209. The list has a public setter, so a
            /// caller can replace or extend it after construction.
            /// </summary>
            public TributadoNaoTributado()
            {
                Codigos = new List<string>();
                Codigos.Add("101.201");
                Codigos.Add("102.202");
                Codigos.Add("103.203");
                Codigos.Add("104.204");
                Codigos.Add("105.205");
                Codigos.Add("106.206");
                Codigos.Add("107.207");
                Codigos.Add("108.208");
                Codigos.Add("109.209");
            }

            public List<string> Codigos { get; set; }
        }

        public class TributadoExportacao
        {
            /// <summary>
            /// Same pattern, joining each 1xx number with the 3xx number that has the same last two
            /// digits, e.g. 101.301.
            /// </summary>
            public TributadoExportacao()
            {
                Codigos = new List<string>();
                Codigos.Add("101.301");
                Codigos.Add("102.302");
                Codigos.Add("103.303");
                Codigos.Add("104.304");
                Codigos.Add("105.305");
                Codigos.Add("106.306");
                Codigos.Add("107.307");
                Codigos.Add("108.308");
                Codigos.Add("109.309");
            }

            public List<string> Codigos { get; set; }
        }

        public class NaoTributadoExportacao
        {
            /// <summary>
            /// Joins each 2xx number with the matching 3xx number, e.g. 201.301 through 209.309.
            /// </summary>
            public NaoTributadoExportacao()
            {
                Codigos = new List<string>();
                Codigos.Add("201.301");
                Codigos.Add("202.302");
                Codigos.Add("203.303");
                Codigos.Add("204.304");
                Codigos.Add("205.305");
                Codigos.Add("206.306");
                Codigos.Add("207.307");
                Codigos.Add("208.308");
                Codigos.Add("209.309");
            }

            public List<string> Codigos { get; set; }
        }

        public class TributadoNaoTributadoExportacao
        {
            /// <summary>
            /// Joins all three groups for the same last two digits, e.g. 101.201.301. This makes
            /// nine three-part codes, where the other lists hold two-part codes.
            /// </summary>
            public TributadoNaoTributadoExportacao()
            {
                Codigos = new List<string>();
                Codigos.Add("101.201.301");
                Codigos.Add("102.202.302");
                Codigos.Add("103.203.303");
                Codigos.Add("104.204.304");
                Codigos.Add("105.205.305");
                Codigos.Add("106.206.306");
                Codigos.Add("107.207.307");
                Codigos.Add("108.208.308");
                Codigos.Add("109.209.309");
            }

            public List<string> Codigos { get; set; }
        }

        /// <summary>
        /// Holds one credit line: its base, rate and value, together with CST, credit code and base
        /// nature as plain values.
        /// </summary>
        public class ValoresCredito
        {
            public TipoPISCOFINS Tipo { get; set; }
            public int CodigoCredito { get; set; }
            public string NaturezaBaseCalculoCredito { get; set; }
            public int CST { get; set; }
            public decimal Aliquota { get; set; }
            public decimal BaseCalculo { get; set; }
            public decimal Valor { get; set; }
        }

        /// <summary>
        /// AnoMes keeps each prior balance tied to its own period. All three amounts are nullable,
        /// so a missing value stays distinct from zero.
        /// </summary>
        public class SaldosCreditosAnteriores
        {
            public int AnoMes { get; set; }
            public int CodigoCredito { get; set; }
            public decimal? ValorCredito { get; set; }
            public decimal? ValorUsado { get; set; }
            public decimal? ValorCreditoUsado { get; set; }
        }

        /// <summary>
        /// All amounts are nullable, so a retention with some values not recorded can still be
        /// carried; the period and nature fields are plain strings.
        /// </summary>
        public class SaldosRetencoesAnteriores
        {
            public TipoPISCOFINS Tipo { get; set; }
            public int AnoMes { get; set; }
            public string PeridoRecebimentoRetencao { get; set; }
            public string IndicadorNaturezaRetencao { get; set; }
            public decimal? ValorTotalRetencao { get; set; }
            public decimal? ValorTotalRetencaoDeduzida { get; set; }
            public decimal? ValorRetencaoPedidoRestituicao { get; set; }
            public decimal? ValorRetencaoDeclaracaoCompensacao { get; set; }
            public decimal? ValorSaldoRetencao { get; set; }
        }

        #endregion

    }
}
