/*
 * Holds the inputs of one calculation run: period, head company code, regime and contribution type
 * choices, and flags for generation and balance handling.
 */
#region

using Jalritor.Util;
using Evvavex.Util;
using System;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades
{
    public class Filtros
    {
        public String MesAno { get; set; }
        public Int32 CodEmpresasMatriz { get; set; }

        /// <summary>
        /// With six characters, MesAno is reordered year first, e.g. "123456" gives "3456" + "12" =
        /// 345612; any other length returns MesAno.Int() as is. A null MesAno fails when its Length
        /// is read.
        /// </summary>
        public Int32 AnoMes
        {
            get
            {
                Int32 anoMes = MesAno.Int();
                if (MesAno.Length == 6)
                    anoMes = (MesAno.Substring(2, 4) + MesAno.Substring(0, 2)).Int();
                return anoMes;
            }
        }

        public string NaturezaPessoaJuridica { get; set; }
        public RegimeApuracaoContribuicoes RegimeApuracaoContribuicao { get; set; }
        public Byte CodigoIndicadorTipoContribuicaoApurada { get; set; }
        public Boolean GerarApuracao { get; set; }
        public String IndicadorTipoSociedadeCooperativa { get; set; }
        public Boolean UtilizarSaldoAnterior { get; set; } = false;
        public Boolean AtualizarSaldos { get; set; } = false;
    }
}
