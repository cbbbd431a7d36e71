/*
 * Input for the divergent-notes listing: company code, a year-month number, a page flag that the
 * constructor sets to false, and a list of MV_NotasItensVendas rows that travels with the filters.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.ListagemNotasDivergentesRegistro1923.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Filtros;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.ListagemNotasDivergentesRegistro1923
{
    public class FiltrosListagemNotasDivergentes
    {
        public int CodEmpresas { get; set; }

        public int AnoMes { get; set; }

        public bool AbrirNaPaginaLocal { get; set; }

        public List<MV_NotasItensVendas> listaNotasItensVendas { get; set; }

        public FiltrosListagemNotasDivergentes()
        {
            AbrirNaPaginaLocal = false;
        }
    }
}
