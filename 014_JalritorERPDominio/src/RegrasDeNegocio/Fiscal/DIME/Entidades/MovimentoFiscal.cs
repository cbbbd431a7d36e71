/*
 * Plain record of fiscal movement amounts tagged by the strings CFOP and UF, with decimal values
 * defaulting to 0 and a ContribuinteICMS flag.
 */
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.DIME.Entidades
{
    public class MovimentoFiscal
    {
        public MovimentoFiscal()
        {

        }

        /// <summary>
        /// CFOP and UF are free strings, so no format or length is enforced here.
        /// </summary>
        public string CFOP { get; set; }
        public string UF { get; set; }
        public decimal Valor { get; set; }
        public decimal BaseCalculo { get; set; }
        public decimal ValorImposto { get; set; }
        public decimal Isentas { get; set; }
        public decimal Outras { get; set; }
        public bool ContribuinteICMS { get; set; }
        public decimal ValorBaseCalculoICMSST { get; set; }
        public decimal ValorICMSST { get; set; }
    }
}
