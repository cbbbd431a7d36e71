/*
 * Filter settings for the royalties report: one company, a list of client codes, an optional date
 * range, an entry or exit type and the print mode.
 */
using Jalritor.Util;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.Royalties
{
    public class FiltrosRoyalties
    {
        public int CodEmpresas { get; set; }
        public List<int> CodClientes { get; set; }
        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }

		public TipoEntradaSaida Tipo { get; set; }

        public ModoImpressao ModoImpressao { get; set; }
    }
}
