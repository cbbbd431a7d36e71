/*
 * Builds the rows of the import process follow-up report in two stages. First, the filters and
 * joins run as one database query, which the first ToList executes; then the deadline rules run in
 * memory against today's date. The filter object filtros and the context _db come from the partial
 * class, and the method returns a new list without storing it. A filter with no value adds no
 * condition.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Relatorios.Comex.AcompanhamentoProcessos.ModelView;

namespace Jalritor.ERP.Dominio.Relatorios.Comex.AcompanhamentoProcessos
{
    public partial class AcompanhamentoProcessos
    {
        /// <summary>
        /// DataTipo of the filter's period: the shipment date; any other value filters by the
        /// arrival (ETA).
        /// </summary>
        public const int DataTipoEmbarque = 2;

        /// <summary>
        /// The processes of the filter (statuses, importer, exporter, buyer, period by ETA or by
        /// shipment), by ETA. The registration deadline (DataRegistro1) is the ETA plus the free
        /// time days, and DataRegistro2 the days left to it while the DI is not registered;
        /// DiasRegistro keeps only the unregistered processes whose deadline falls within that
        /// many days from today. Net weight sums the products' weights, gross weight the
        /// containers'.
        /// </summary>
        private List<MV_AcompanhamentoProcessos> CarregarProcessos()
        {
            // Starts from an unexecuted query, so each filter below only adds a Where clause to
            // the same SQL statement.
            var processos = _db.TAB_ComexProcessos.AsQueryable();

            // A process without status is compared as 0, so it is kept only if 0 is among the
            // chosen statuses; a null or empty list keeps all statuses.
            if (filtros.CodStatusProcessos != null && filtros.CodStatusProcessos.Count > 0)
                processos = processos.Where(prc => filtros.CodStatusProcessos.Contains(prc.CodComexProcessosStatus ?? 0));
            // Codes of zero or less mean no restriction; the same holds for exporter and buyer.
            if (filtros.CodImportador > 0)
                processos = processos.Where(prc => prc.CodImportador == filtros.CodImportador);
            if (filtros.CodExportador > 0)
                processos = processos.Where(prc => prc.CodExportador == filtros.CodExportador);
            if (filtros.CodComprador > 0)
                processos = processos.Where(prc => prc.CodComprador == filtros.CodComprador);

            if (filtros.DataInicial.HasValue)
            {
                // The start is cut to midnight, so a start of 05/03 14:00 still includes processes
                // dated earlier that day.
                DateTime inicio = filtros.DataInicial.Value.Date;
                processos = filtros.DataTipo == DataTipoEmbarque
                    ? processos.Where(prc => prc.DataEmbarque >= inicio)
                    : processos.Where(prc => prc.DataChegada >= inicio);
            }
            if (filtros.DataFinal.HasValue)
            {
                // The end becomes midnight of the next day and is compared with <, so the whole
                // last day counts whatever its time: an end of 31/01 gives 01/02 00:00, and a
                // process at 31/01 23:59 is kept.
                DateTime fim = filtros.DataFinal.Value.Date.AddDays(1);
                processos = filtros.DataTipo == DataTipoEmbarque
                    ? processos.Where(prc => prc.DataEmbarque < fim)
                    : processos.Where(prc => prc.DataChegada < fim);
            }

            // Left joins keep processes whose status, importer, exporter, agent, carrier or port
            // of shipment is missing, leaving that name null; the database sums the weights over
            // the process's product and container rows.
            var dados = (from prc in processos
                         join sta in _db.TAB_ComexProcessosStatus on prc.CodComexProcessosStatus equals (int?)sta.Cod into status
                         from sta in status.DefaultIfEmpty()
                         join imp in _db.TAB_Clientes on prc.CodImportador equals imp.Cod into importadores
                         from imp in importadores.DefaultIfEmpty()
                         join exp in _db.TAB_Clientes on prc.CodExportador equals exp.Cod into exportadores
                         from exp in exportadores.DefaultIfEmpty()
                         join age in _db.TAB_Clientes on prc.CodAgente equals (int?)age.Cod into agentes
                         from age in agentes.DefaultIfEmpty()
                         join arm in _db.TAB_Clientes on prc.CodArmador equals (int?)arm.Cod into armadores
                         from arm in armadores.DefaultIfEmpty()
                         join porto in _db.TAB_ComexPortos on prc.CodComexPortosEmbarque equals (int?)porto.Cod into portos
                         from porto in portos.DefaultIfEmpty()
                         select new
                         {
                             prc.Cod,
                             prc.CodComexProcessosStatus,
                             prc.Numero,
                             prc.NumeroOrigem,
                             Status = sta.Descricao,
                             prc.NumeroBL,
                             prc.DataRegistroDI,
                             prc.DataDesembaraco,
                             prc.DataChegada,
                             prc.DataPresencaCarga,
                             prc.FreeTime,
                             prc.CanalDI,
                             prc.COCodigo,
                             prc.BookingCod,
                             Importador = imp.Descricao,
                             Exportador = exp.Descricao,
                             Agente = age.Descricao,
                             Armador = arm.Descricao,
                             PortoEmbarque = porto.Descricao,
                             PesoLiquido = prc.TAB_ComexProcessosProdutos.Sum(p => p.Peso),
                             PesoBruto = prc.TAB_ComexProcessosContainer.Sum(c => c.Peso)
                         }).ToList();

            // Read once, so every row measures its deadline against the same day.
            DateTime hoje = DateTime.Today;
            var lista = new List<MV_AcompanhamentoProcessos>();
            // Processes without ETA sort last through DateTime.MaxValue; number and then code
            // break ties, so equal ETAs keep a fixed order.
            foreach (var prc in dados.OrderBy(x => x.DataChegada ?? DateTime.MaxValue).ThenBy(x => x.Numero).ThenBy(x => x.Cod))
            {
                // Example: ETA 10/03 with FreeTime 7 gives 17/03; a null FreeTime adds no days,
                // and a null ETA gives no deadline.
                DateTime? prazoRegistro = prc.DataChegada?.Date.AddDays(prc.FreeTime ?? 0);
                bool registrada = prc.DataRegistroDI.HasValue;

                // With DiasRegistro 5 and today 14/03 the limit is 19/03: a deadline of 17/03, or
                // one already past, is kept, while 20/03, a registered DI or a missing deadline
                // drops the process. DiasRegistro of 0 or less keeps every process.
                if (filtros.DiasRegistro > 0 && (registrada || !prazoRegistro.HasValue || prazoRegistro.Value > hoje.AddDays(filtros.DiasRegistro)))
                    continue;

                // DataRegistro2 is the day difference to the deadline and turns negative once
                // overdue (deadline 17/03 on 14/03 gives 3); it is blank when the DI is
                // registered. Dates are written as dd/MM/yyyy text, blank when absent.
                lista.Add(new MV_AcompanhamentoProcessos
                {
                    CodComexProcessos = prc.Cod,
                    CodComexProcessosStatus = prc.CodComexProcessosStatus ?? 0,
                    CodigoInterno = prc.Numero,
                    NumeroOrigem = prc.NumeroOrigem,
                    StatusDescricao = prc.Status,
                    DataRegistro1 = prazoRegistro.HasValue ? prazoRegistro.Value.ToString("dd/MM/yyyy") : string.Empty,
                    DataRegistro2 = prazoRegistro.HasValue && !registrada ? (prazoRegistro.Value - hoje).Days.ToString() : string.Empty,
                    CodigoBL = prc.NumeroBL,
                    DataRegistroDI = prc.DataRegistroDI.HasValue ? prc.DataRegistroDI.Value.ToString("dd/MM/yyyy") : string.Empty,
                    DataDesembaraco = prc.DataDesembaraco.HasValue ? prc.DataDesembaraco.Value.ToString("dd/MM/yyyy") : string.Empty,
                    DataETA = prc.DataChegada,
                    Importador = prc.Importador,
                    Exportador = prc.Exportador,
                    CodFreeTime = prc.FreeTime,
                    CodDIstatus = prc.CanalDI.HasValue ? (int?)prc.CanalDI.Value : null,
                    PesoLiquido = prc.PesoLiquido,
                    PesoBruto = prc.PesoBruto,
                    PortoEmbarqueDsc = prc.PortoEmbarque,
                    AgenteBL = prc.Agente,
                    DataPresencaCarga = prc.DataPresencaCarga,
                    COCodigo = prc.COCodigo,
                    BookingCod = prc.BookingCod,
                    AgenciaCarga = prc.Armador
                });
            }
            return lista;
        }
    }
}
