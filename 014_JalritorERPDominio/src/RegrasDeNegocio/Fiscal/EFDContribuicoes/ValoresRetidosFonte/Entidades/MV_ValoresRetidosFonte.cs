/*
 * View model for one withheld-at-source record, which GravarValoresRetidosFonte.Gravar copies
 * field by field into the stored entity. Several properties are derived. AnoMes comes from the
 * screen text when that text is usable. Each balance is total minus deducted unless a positive
 * balance was set. Periodo and TipoDescricao are display strings computed on read.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using UtilHelper = Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ValoresRetidosFonte.Entidades
{
    public class MV_ValoresRetidosFonte
    {
        /// <summary>
        /// When true, Gravar looks up the existing row by Cod and updates it; when false, it
        /// inserts a new row.
        /// </summary>
        public bool Edit { get; set; }
        public int Cod { get; set; }
        public int CodEmpresasMatriz { get; set; }
        public TipoPISCOFINS Tipo { get; set; }

        private int anoMes;

        /// <summary>
        /// AnoMesTela takes priority: a six-character MMYYYY text is reordered into YYYYMM digits,
        /// so "123456" yields 345612. Otherwise the setter's value is returned.
        /// </summary>
        public int AnoMes
        {
            get
            {
                if (!string.IsNullOrEmpty(AnoMesTela) && AnoMesTela.Length == 6)
                    return UtilHelper.ConversorHelper.Int(AnoMesTela.Substring(2, 4) + AnoMesTela.Substring(0, 2));
                else
                    return this.anoMes;
            }
            set { this.anoMes = value; }
        }
        public string IndicadorNaturezaRetencao { get; set; }
        public decimal? ValorTotalRetencao { get; set; }
        public decimal? ValorRetencaoDeduzida { get; set; }
        public decimal? ValorRetencaoDeclaracaoCompensacao { get; set; }
        public decimal? ValorRetencaoPedidoRestituicao { get; set; }

        private decimal? _valorSaldoRetencao;

        /// <summary>
        /// A stored balance is returned only when it is greater than zero. Null, zero or a negative
        /// value falls back to ValorTotalRetencao minus ValorRetencaoDeduzida; for example, total
        /// 100 and deducted 30 give 70. If either operand is null the result is null. The PIS and
        /// COFINS balances below follow the same rule with their own fields.
        /// </summary>
        public decimal? ValorSaldoRetencao
        {
            get
            {
                if (_valorSaldoRetencao > 0)
                    return this._valorSaldoRetencao;
                else
                    return ValorTotalRetencao - ValorRetencaoDeduzida;
            }
            set { this._valorSaldoRetencao = value; }
        }

        public decimal? ValorTotalRetencaoPIS { get; set; }
        public decimal? ValorRetencaoDeduzidaPIS { get; set; }
        private decimal? _valorSaldoRetencaoPIS;

        public decimal? ValorSaldoRetencaoPIS
        {
            get
            {
                if (_valorSaldoRetencaoPIS > 0)
                    return this._valorSaldoRetencaoPIS;
                else
                    return ValorTotalRetencaoPIS - ValorRetencaoDeduzidaPIS;
            }
            set { this._valorSaldoRetencaoPIS = value; }
        }


        public decimal? ValorTotalRetencaoCOFINS { get; set; }
        public decimal? ValorRetencaoDeduzidaCOFINS { get; set; }
        private decimal? _valorSaldoRetencaoCOFINS;

        public decimal? ValorSaldoRetencaoCOFINS
        {
            get
            {
                if (_valorSaldoRetencaoCOFINS > 0)
                    return this._valorSaldoRetencaoCOFINS;
                else
                    return ValorTotalRetencaoCOFINS - ValorRetencaoDeduzidaCOFINS;
            }
            set { this._valorSaldoRetencaoCOFINS = value; }
        }
        public string AnoMesTela { get; set; }

        /// <summary>
        /// Formats AnoMes as MM/YYYY by splitting its digits after position 4, so 123456 gives
        /// "56/1234". AnoMes needs at least six digits, because a shorter value such as the default
        /// 0 makes Substring throw ArgumentOutOfRangeException.
        /// </summary>
        public string Periodo
        {
            get
            {
                return $"{AnoMes.ToString().Substring(4, 2)}/{AnoMes.ToString().Substring(0, 4)}";
            }
        }

        public string TipoDescricao
        {
            get
            {
                // Passes Tipo and the flag true to EnumHelper to get the display text of the tax
                // type.
                return UtilHelper.EnumHelper.RetornaDescricaoDoEnumerado(Tipo, true);
            }
        }
    }
}
