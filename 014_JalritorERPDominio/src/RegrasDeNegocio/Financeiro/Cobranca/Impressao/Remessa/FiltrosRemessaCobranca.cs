/*
 * Carries the inputs for the collection remittance report: RemessaCobranca prints the company,
 * bank and number as parameters and binds the row list as data.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobranca.Impressao.Remessa.ModelView;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobranca.Impressao.Remessa
{
    public class FiltrosRemessaCobranca
    {
        public FiltrosRemessaCobranca()
        {
            // The list starts empty, so an unset filter still yields a non-null data source.
            RemessasCobranca = new List<MV_RemessaCobranca>();
        }
        public int CodEmpresas { get; set; }
        public string Empresa { get; set; }
        public string Banco { get; set; }
        public int NumeroRemessa { get; set; }
        public List<MV_RemessaCobranca> RemessasCobranca { get; set; }
    }
}
