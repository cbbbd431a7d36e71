/*
 * Plain holder of a declarant's header data: two strings, a reference period string and seven int
 * settings.
 */
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.DIME.Entidades
{
    public class DadosEmpresa
    {
        public DadosEmpresa()
        {

        }

        public string NumeroInscricao { get; set; }

        public string NomeContribuinte { get; set; }

        public string PeriodoReferencia { get; set; }

        /// <summary>
        /// These ints are not typed as the EnumeradosDIME enums of similar name, so moving between
        /// them takes a cast, and no value, including the default 0, is checked here.
        /// </summary>
        public int TipoDeclaracao { get; set; }

        public int RegimeApuracao { get; set; }

        public int ApuracaoConsolidada { get; set; }

        public int TransferenciaCreditosPeriodo { get; set; }

        public int Movimento { get; set; }

        public int Substitutotributario { get; set; }

        public int PossuiEscritaContabil { get; set; }
    }
}
