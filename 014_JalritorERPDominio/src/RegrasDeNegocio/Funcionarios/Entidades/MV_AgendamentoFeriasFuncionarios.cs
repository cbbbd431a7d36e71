/*
 * View model for a vacation schedule, used as the query result and as the input for saving.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Funcionarios.Entidades
{
    public class MV_AgendamentoFeriasFuncionarios
    {

        public int Cod { get; set; }

        public int CodFuncionarios { get; set; }

        public DateTime DataInicioAgendamentoFerias { get; set; }

        public DateTime DataFinalAgendamentoFerias { get; set; }

    }
}
