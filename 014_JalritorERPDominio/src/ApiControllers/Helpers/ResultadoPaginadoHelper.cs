/*
 * Wraps one page of results with paging figures derived from a skip offset, a page size and a
 * total record count.
 */
using System;
using System.Collections.Generic;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.ApiControllers.Helpers
{
    public class ResultadoPaginadoHelper<T>
    {
        public ResultadoPaginadoHelper(int paginaSkip, int paginaTake, int totalRegistros, List<T> dados)
        {
            // The page number is ceil((skip+1)/take). Example: skip 20 with take 10 gives 21/10 =
            // 2.1, so page 3.
            Pagina = ConversorHelper.Int(Math.Ceiling(ConversorHelper.Double((decimal)(paginaSkip + 1) / ConversorHelper.Decimal(paginaTake))));
            RegistrosPagina = paginaTake;
            TotalRegistros = totalRegistros;
            Dados = dados;
        }

        public int Pagina { get; private set; }
        public int RegistrosPagina { get; private set; }
        /// <summary>
        /// This is recomputed on every read. Example: 45 records at 10 per page give 4.5, rounded
        /// up to 5 pages.
        /// </summary>
        public int TotalPaginas { get { return (int)Math.Ceiling((double)TotalRegistros / RegistrosPagina); } }
        public int TotalRegistros { get; private set; }

        public List<T> Dados { get; private set; }
    }
}
