/*
 * Holds the filter and the view model used for Registro 1601 listings. FiltrosRegistro1601
 * computes its integer AnoMes from the Periodo text, and MV_Registro1601 computes its Periodo text
 * from the stored AnoMes. Each class therefore stores only one of the two values.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Registro1601.Entidades
{
    public class FiltrosRegistro1601
    {
        public string Periodo { get; set; }
        public int AnoMes
        {
            get
            {
                string anoMes = string.Empty;
                // Takes the year from offset 2 and the month from offset 0 and joins them year
                // first, so the period 032024 gives 202403.
                if (!string.IsNullOrWhiteSpace(Periodo))
                    anoMes = TextoHelper.Substring(Periodo, 2, 4) + TextoHelper.Substring(Periodo, 0, 2);

                return ConversorHelper.Int(anoMes);
            }
        }

        public int CodEmpresas { get; set; }
        public int CodClientesPagamento { get; set; } = 0;
        public int CodClientesIntermediador { get; set; } = 0;
        public string Ordem { get; set; }
        public System.Web.UI.WebControls.SortDirection? DirecaoOrdem { get; set; }
    }

    public class MV_Registro1601
    {
        public int Cod { get; set; }
        public int AnoMes { get; set; }
        public string Periodo
        {
            get
            {
                string periodo = string.Empty;

                if (AnoMes > 0)
                {
                    // For AnoMes 202403, the text 202403 gives month 03 and year 2024, shown as
                    // 03/2024. This assumes a six-digit value; an AnoMes of 0 or less yields an
                    // empty string.
                    periodo = string.Format("{0}/{1}", AnoMes.ToString().Substring(4, 2), AnoMes.ToString().Substring(0, 4));
                }
                return periodo;
            }
        }
        public int CodEmpresas { get; set; }
        public string Empresa { get; set; }
        public int? CodClientesPagamento { get; set; }
        public string ClientePagamento { get; set; }
        public int? CodClientesIntermediador { get; set; }
        public string ClienteIntermediador { get; set; }
        public decimal? ValorBrutoVendas { get; set; }
        public decimal? ValorBrutoPrestacaoServico { get; set; }
        public decimal? ValorTotalOutros { get; set; }
    }
}
