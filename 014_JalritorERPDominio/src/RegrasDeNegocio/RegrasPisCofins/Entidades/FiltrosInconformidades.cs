/*
 * Holds one set of PIS/COFINS filter values: CST codes, credit, base and revenue codes, rates,
 * contribution code and origin. Rates start at zero and Origem starts at RegraPISCOFINS unless
 * assigned.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.Entidades
{
    public class FiltrosInconformidades
    {
        public int CSTPis { get; set; }
        public int CSTCofins { get; set; }
        public int CodigoTipoCredito { get; set; }
        public int CodigoBaseCalculoCredito { get; set; }
        public int CodigoNaturezaReceita { get; set; }
        public decimal AliquotaPis { get; set; } = 0;
        public decimal AliquotaCofins { get; set; } = 0;
        public int CodigoContribuicao { get; set; }
        public OrigemPisCofins Origem { get; set; } = OrigemPisCofins.RegraPISCOFINS;
    }
}
