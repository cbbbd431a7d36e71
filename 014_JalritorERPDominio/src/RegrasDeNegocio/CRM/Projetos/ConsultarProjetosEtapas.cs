/*
 * Reads a CRM project's stages and activities through the shared database context and assembles
 * them for display. CarregarEtapasProjeto loads the stored stages. It adds a synthetic "SEM ETAPA"
 * stage with Cod 0 when the project has unplanned minutes or unstaged activities. It then loads
 * every activity once through CarregarAtividadesEtapasProjeto and totals their minutes per stage.
 * Activities with a null or zero stage are mapped to 0, so they fall under the synthetic stage.
 * ConsultaEtapasProjeto returns only the stored stage rows, without totals.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public partial class ConsultarProjetosEtapas
    {
        private Repositorio.DataBaseEntities _db;
        /// <summary>
        /// When a context is passed in, every query here runs on it. Otherwise the instance creates
        /// its own context.
        /// </summary>
        public ConsultarProjetosEtapas(Repositorio.DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new Repositorio.DataBaseEntities();
        }

        /// <summary>
        /// Fills the out view model with the stage list and the full activity list. Both flags are
        /// passed straight through to the activity loader.
        /// </summary>
        public void CarregarEtapasProjeto(int codProjetos, out Entidades.MV_ProjetosEtapas mv_ProjetosEtapas, bool carregarDescricaoAtividade = false, bool mostrarTarefas = false)
        {
            mv_ProjetosEtapas = new Entidades.MV_ProjetosEtapas();
            // Because this is an inner join with the project, each stage row also carries the
            // project's group, client and responsible user.
            List<Entidades.Etapas> etapas = (
                from eta in _db.crm_TAB_ProjetosEtapas
                join proj in _db.crm_TAB_Projetos on eta.CodProjetos equals proj.Cod
                where eta.CodProjetos == codProjetos
                select new Entidades.Etapas
                {
                    Cod = eta.Cod,
                    Nivel = eta.Nivel,
                    Descricao = eta.Descricao,
                    DataPrevisao = eta.DataPrevisao,
                    CodProjetos = proj.Cod,
                    CodAtividadesGrupos = proj.CodAtividadesGrupos,
                    CodClientes = proj.CodClientes,
                    CodUsuarioResponsavel = proj.CodUsuariosResponsavel,
                    MinutosPrevistos = eta.MinutosPrevistos
                }).ToList();

            // Gives 0 when the project has no HorasPrevista or the project does not exist.
            int horasPrevistasProjeto = _db.crm_TAB_Projetos.Where(x => x.Cod == codProjetos).Select(x => x.HorasPrevista).FirstOrDefault() ?? 0;

            // Null and 0 stage codes both count as "without stage". This query runs only when
            // Count() is called below.
            var atividadesSemEtapa = _db.crm_TAB_Atividades.Where(ati => ati.CodProjetos == codProjetos && (ati.CodProjetosEtapas ?? 0) == 0).Select(ati => new { Cod = ati.Cod });
            // Example: 10 project hours = 600 minutes, and stages planned at 120 and 300 minutes
            // leave 180. If the stages exceed the project's hours, the value is negative.
            int MinutosPrevistosSemEtapa = (horasPrevistasProjeto * 60) - etapas.Sum(x => x.MinutosPrevistos ?? 0);

            // A negative remainder still produces the synthetic stage when unstaged activities
            // exist, and that stage then carries the negative minutes.
            if (MinutosPrevistosSemEtapa > 0 || atividadesSemEtapa.Count() > 0)
            {
                Entidades.Etapas etapa = new Entidades.Etapas
                {
                    Cod = 0,
                    Descricao = "SEM ETAPA",
                    CodProjetos = codProjetos
                };

                // Copies the project-level fields from the first stage, since all rows share them.
                // With no stored stages, these fields keep their defaults.
                if (etapas.Count > 0)
                {
                    etapa.CodAtividadesGrupos = etapas[0].CodAtividadesGrupos;
                    etapa.CodClientes = etapas[0].CodClientes;
                    etapa.CodUsuarioResponsavel = etapas[0].CodUsuarioResponsavel;
                }

                etapa.MinutosPrevistos = MinutosPrevistosSemEtapa;

                etapas.Add(etapa);
            }
            // OrderBy is stable, so stages with equal Nivel keep their current order, with the
            // synthetic stage after the stored ones.
            etapas = etapas.OrderBy(x => x.Nivel).ToList();

            // -1 loads the activities of every stage in one query. They are then split per stage
            // in memory below.
            mv_ProjetosEtapas.Atividades = CarregarAtividadesEtapasProjeto(codProjetos, -1, carregarDescricaoAtividade, mostrarTarefas);

            foreach (var etapa in etapas)
            {
                // Sums the minutes of the activities whose stage code matches. A stage with no
                // activities gets 0.
                etapa.HorasUtilizadasInt = mv_ProjetosEtapas.Atividades.Where(x => x.CodProjetosEtapas == etapa.Cod).Sum(x => x.HorasUtilizadasInt);
                etapa.HorasCobradasInt = mv_ProjetosEtapas.Atividades.Where(x => x.CodProjetosEtapas == etapa.Cod).Sum(x => x.HorasCobradasInt);
            }

            mv_ProjetosEtapas.Etapas = etapas;
        }
        
        /// <summary>
        /// The project's activities (codProjetosEtapas -1: of every stage; 0: those without a
        /// stage), each with the minutes its tasks' time entries add up to and the way its type
        /// counts hours toward the project (a type that sets none counts the executed hours).
        /// carregarDescricaoAtividade brings the activity's text; mostrarTarefas adds its tasks'
        /// time entries to it, one line each.
        /// </summary>
        public List<Entidades.Atividades> CarregarAtividadesEtapasProjeto(int codProjetos, int codProjetosEtapas, bool carregarDescricaoAtividade = false, bool mostrarTarefas = false)
        {
            // Left joins keep activities that have no type or no responsible contact; for those,
            // Responsavel and TipoContabilizacao come back null. Minutos sums every time entry of
            // the activity's tasks, with 0 when there are none.
            var dados = (from ati in _db.crm_TAB_Atividades
                         join tipo in _db.crm_TAB_AtividadesTipos on ati.CodAtividadesTipos equals (int?)tipo.cod into tipos
                         from tipo in tipos.DefaultIfEmpty()
                         join con in _db.TAB_Contatos on ati.CodUsuariosResponsavel equals (int?)con.Cod into contatos
                         from con in contatos.DefaultIfEmpty()
                         where ati.CodProjetos == codProjetos
                            && (codProjetosEtapas == -1 || (ati.CodProjetosEtapas ?? 0) == codProjetosEtapas)
                         select new
                         {
                             ati.Cod,
                             CodProjetosEtapas = ati.CodProjetosEtapas ?? 0,
                             ati.Titulo,
                             ati.Descricao,
                             ati.DataPrevisao,
                             Responsavel = con.Descricao,
                             TipoContabilizacao = tipo.TipoContabilizacaoHorasProjeto,
                             ati.HorasOrcadas,
                             Minutos = _db.TAB_TarefasTempos.Where(tmp => tmp.TAB_Tarefas.CodAtividades == ati.Cod).Sum(tmp => tmp.Tempo) ?? 0
                         }).ToList();

            // Sorting happens in memory, by planned date with Cod as the tie-breaker. HorasOrcadas
            // is turned into text or left null.
            var atividades = dados.OrderBy(x => x.DataPrevisao).ThenBy(x => x.Cod).Select(x => new Entidades.Atividades
            {
                CodAtividades = x.Cod,
                CodProjetosEtapas = x.CodProjetosEtapas,
                Titulo = x.Titulo,
                Descricao = carregarDescricaoAtividade ? x.Descricao : null,
                Responsavel = x.Responsavel,
                DataPrevisao = x.DataPrevisao,
                TipoContabilizacaoHorasProjeto = x.TipoContabilizacao ?? TipoContabilizacaoHorasProjeto.HorasExecutadas,
                HorasOrcadas = x.HorasOrcadas.HasValue ? x.HorasOrcadas.Value.ToString() : null,
                HorasUtilizadasInt = x.Minutos
            }).ToList();

            // Skips the extra time-entry query when it is disabled or there are no activities to
            // attach lines to.
            if (mostrarTarefas && atividades.Count > 0)
            {
                // The codes are nullable so they match the nullable CodAtividades on tasks inside
                // Contains.
                List<int?> codAtividades = atividades.Select(x => (int?)x.CodAtividades).ToList();
                // Reads all entries for these activities in one query, then orders them in memory
                // by start date and start time.
                var tempos = _db.TAB_TarefasTempos.Where(tmp => codAtividades.Contains(tmp.TAB_Tarefas.CodAtividades))
                    .Select(tmp => new { CodAtividades = tmp.TAB_Tarefas.CodAtividades ?? 0, tmp.DataInicio, tmp.HoraInicio, tmp.HoraFim, tmp.Tempo })
                    .ToList()
                    .OrderBy(x => x.DataInicio).ThenBy(x => x.HoraInicio);

                foreach (var atividade in atividades)
                {
                    // Each line is the start date as dd/MM/yyyy plus a space (omitted when there
                    // is no date), the start and end times, and Tempo formatted by MinutosEmHoras,
                    // with null counted as 0.
                    var linhas = tempos.Where(x => x.CodAtividades == atividade.CodAtividades)
                        .Select(x => (x.DataInicio.HasValue ? x.DataInicio.Value.ToString("dd/MM/yyyy") + " " : "")
                            + x.HoraInicio + " - " + x.HoraFim + " (" + Evvavex.Util.FormatHelper.MinutosEmHoras(x.Tempo ?? 0) + ")")
                        .ToList();
                    // Puts the existing description first when it is non-empty, then the lines,
                    // joined with <br/>. Activities without entries keep their description
                    // unchanged.
                    if (linhas.Count > 0)
                        atividade.Descricao = string.Join("<br/>", new[] { atividade.Descricao }.Where(d => !string.IsNullOrEmpty(d)).Concat(linhas));
                }
            }

            return atividades;
        }

        /// <summary>
        /// Returns the stored stages in query order, with no synthetic stage and no hour totals.
        /// </summary>
        public List<Entidades.ProjetosEtapas> ConsultaEtapasProjeto(int codProjetos) {
            return (from eta in _db.crm_TAB_ProjetosEtapas
             where eta.CodProjetos == codProjetos
             select new Entidades.ProjetosEtapas()
             {
                Cod = eta.Cod,
                Nivel = eta.Nivel,
                Descricao = eta.Descricao,
                DataPrevisao = eta.DataPrevisao,
                MinutosPrevistos = eta.MinutosPrevistos
              }).ToList();
        }

    }
}
