/*
 * Carries a code, a send time as text, a company code and operation nature codes, and the
 * constructor starts the list empty.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas.Entidades
{
    public class MV_Giver
    {
        public MV_Giver()
        {
            CodNaturezasOperacoes = new List<int>();
        }

        public int Cod { get; set; }
        public string HorarioEnvio { get; set; }
        public int CodEmpresas { get; set; }
        public List<int> CodNaturezasOperacoes { get; set; }
    }
}
