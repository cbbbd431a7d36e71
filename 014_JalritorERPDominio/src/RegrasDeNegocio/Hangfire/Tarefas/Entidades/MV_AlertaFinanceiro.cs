/*
 * Payload for the financial alert routine, whose constructor starts the code list empty so it
 * serializes as an empty array.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas.Entidades
{
    public class MV_AlertaFinanceiro
    {
        public MV_AlertaFinanceiro()
        {
            CodEmpresasConfiguracoes = new List<int>();
        }

        public int CodRotinasAutomaticasAlertaFinanceiro { get; set; }
        public List<int> CodEmpresasConfiguracoes { get; set; }
    }
}
