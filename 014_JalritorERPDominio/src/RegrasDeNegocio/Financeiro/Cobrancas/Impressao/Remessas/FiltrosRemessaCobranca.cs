/*
 * Carries the header values and rows for the remittance report: company code and name, bank,
 * remittance number and the rows. The constructor starts with an empty row list, so a filter
 * nobody fills gives a report without rows.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Impressao.Remessas.ModelView;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Impressao.Remessas
{
    public class FiltrosRemessaCobranca
    {
        public FiltrosRemessaCobranca()
        {
            RemessasCobranca = new List<MV_RemessaCobranca>();
        }

        public int CodEmpresas { get; set; }

        public string Empresa { get; set; }

        public string Banco { get; set; }

        public int NumeroRemessa { get; set; }   

        public List<MV_RemessaCobranca> RemessasCobranca { get; set; }
    }
}
