/*
 * Pairs a routine code with its company codes, starting the list empty so it can be added to at
 * once.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro.Entidades
{
    internal class MV_RotinasAutomaticasAlertaFinanceiroEmpresas
    {
        public MV_RotinasAutomaticasAlertaFinanceiroEmpresas()
        {
            this.CodEmpresas = new List<int>();
        }

        public int Cod { get; set; }
        public List<int> CodEmpresas { get; set; }
    }
}
