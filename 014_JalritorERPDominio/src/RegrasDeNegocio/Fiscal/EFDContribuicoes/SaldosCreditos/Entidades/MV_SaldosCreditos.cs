using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos.Entidades
{
    /// <summary>
    /// Screen model of a saldo/crédito record, used both for editing and for listing.
    /// </summary>
    public class MV_SaldosCreditos
    {
        public bool Edit { get; set; }

        /// <summary>
        /// ID na tabela de saldos e créditos
        /// </summary>
        public int Cod { get; set; }

        /// <summary>
        /// Matriz da empresa
        /// </summary>
        public int CodEmpresasMatriz { get; set; }

        /// <summary>
        /// Tipo de PIS / COFINS
        /// </summary>
        public TipoPISCOFINS Tipo { get; set; }

        /// <summary>
        /// Codigo do Crédito
        /// </summary>
        public int CodigoCredito { get; set; }

        private int anoMes;
        /// <summary>
        /// Ano e mês de referência
        /// </summary>
        public int AnoMes
        {
            get
            {
                // A six-character AnoMesTela takes precedence and is reordered, e.g. "032024"
                // becomes 202403. Otherwise the stored value is returned.
                if (!string.IsNullOrEmpty(AnoMesTela) && AnoMesTela.Length == 6)
                    return Evvavex.Util.ConversorHelper.Int(AnoMesTela.Substring(2, 4) + AnoMesTela.Substring(0, 2));

                return anoMes;
            }
            set
            {
                anoMes = value;
            }
        }

        public decimal? ValorCredito { get; set; }

        public decimal? ValorCreditoUsado { get; set; }

        public decimal? ValorAnterior { get; set; }

        private decimal? _valorSaldoCredito;
        public decimal? ValorSaldoCredito {

            get
            {
                // A stored saldo above zero wins. Zero, negative or null falls back to credit
                // minus used, e.g. 500 - 120 = 380. If either operand is null the result is null.
                if (_valorSaldoCredito > 0)
                    return _valorSaldoCredito;

                return ValorCredito - ValorCreditoUsado;
            }
            set
            {
                _valorSaldoCredito = value;
            }

        }

        /// <summary>
        /// Valor que será informado como usado na alteração do registro (servirá aumentar o valor de outro registro) 
        /// </summary>
        public decimal ValorUsado { get; set; }

        /// <summary>
        /// Valor anterior que será atualizado (será consultado no banco no método de gravação ) 
        /// </summary>
        public decimal ValorCreditoUsadoAnterior { get; set; }

        /// <summary>
        /// Indica que o saldo de crédito foi gerado na apuração do mês.
        /// 0 - Não gerado na apuração
        /// 1 - Gerado na apuração
        /// </summary>
        public bool GeradoPelaApuracao { get; set; }

        public decimal? ValorCreditoPIS { get; set; }

        public decimal? ValorCreditoUsadoPIS { get; set; }

        private decimal? _valorSaldoPIS;
        public decimal? ValorSaldoPIS
        {

            get
            {
                // Same rule as ValorSaldoCredito, applied to the PIS values.
                if (_valorSaldoPIS > 0)
                    return _valorSaldoPIS;

                return ValorCreditoPIS - ValorCreditoUsadoPIS;
            }
            set
            {
                _valorSaldoPIS = value;
            }

        }

        public decimal? ValorCreditoCOFINS { get; set; }

        public decimal? ValorCreditoUsadoCOFINS { get; set; }

        private decimal? _valorSaldoCOFINS;
        public decimal? ValorSaldoCOFINS
        {

            get
            {
                // Same rule as ValorSaldoCredito, applied to the COFINS values.
                if (_valorSaldoCOFINS > 0)
                    return _valorSaldoCOFINS;

                return ValorCreditoCOFINS - ValorCreditoUsadoCOFINS;
            }
            set
            {
                _valorSaldoCOFINS = value;
            }

        }


        public string AnoMesTela { get; set; }

        public string Periodo 
        {
            get
            {
                // Requires AnoMes of at least six digits in year-month order, e.g. 202403 gives
                // "03/2024". A shorter value such as 0 makes Substring throw.
                return $"{AnoMes.ToString().Substring(4, 2)}/{AnoMes.ToString().Substring(0, 4)}";

            }
        }

        public string TipoDescricao
        {
            get
            {

                return Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(Tipo, true);
            }
        }


    }
}
