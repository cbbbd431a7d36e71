/*
 * Plain data holder for a company key, a company name and a start and end date, with no logic of
 * its own.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Registro1601.Entidades
{
    public class FiltrosEFD
    {
        public int CodEmpresas { get; set; }
        public string Empresa { get; set; }
        public DateTime DataInicial { get; set; }
        public DateTime DataFinal { get; set; }
    }
}
