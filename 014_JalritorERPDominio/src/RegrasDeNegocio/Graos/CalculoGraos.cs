/*
 * Plain data holders for grain contributions. One holds a decimal rate for each of seven named
 * contributions plus PesoSaco. The other holds a matching boolean switch per contribution.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos
{
    public class MV_TaxaContribuicoes
    {
        public decimal TaxaFETHAB { get; set; }
        public decimal TaxaIMAFIR { get; set; }
        public decimal TaxaIAGRO { get; set; }
        public decimal TaxaFUNDEINFRA { get; set; }
        public decimal TaxaFUNDERSUL { get; set; }
        public decimal TaxaFUNDEMS { get; set; }
        public decimal TaxaCDO { get; set; }
        public decimal PesoSaco { get; set; }
    }

    /// <summary>
    /// FETHAB, IMAFIR, IAGRO and FUNDEINFRA use Descontar switches, while FUNDERSUL, FUNDEMS and
    /// CDO use Calcular switches.
    /// </summary>
    public class MV_DescontarContribuicoes
    {
        public bool DescontarFETHAB { get; set; }
        public bool DescontarIMAFIR { get; set; }
        public bool CalcularFUNDERSUL { get; set; }
        public bool CalcularFUNDEMS { get; set; }
        public bool DescontarIAGRO { get; set; }
        public bool DescontarFUNDEINFRA { get; set; }
        public bool CalcularCDO { get; set; }
    }
}
