using Evvavex.Util;
using AtualizacaoDataBase.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioEmail;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Hangfire;
using Jalritor.Util.UI.Mensagens.Exception;
using LinqKit;
using NCrontab;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Diagnostics;
using System.Linq;
using System.Threading;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire
{
    public class Jobs
    {
        private DataBaseEntities _db;
        /// <summary>
        /// These prefixes are shared by each Create and Remove pair. Changing one leaves jobs
        /// registered under the old id unreachable by the Remove methods.
        /// </summary>
        const string jobRotinas = "rotinaSQL_";
        const string jobFusion = "fusion_";
        const string jobEnvioRelatorios = "Envio_Relatorios";
        const string jobRotinaConciliadorasCartoes = "rotinaConciliadorasCartoes_";
        const string jobLancamentoCte = "LancamentoCTE_";
        const string jobRotinaEnvioXmlAcode = "rotinaEnvioXmlAcode_";
        public Jobs(DataBaseEntities db = null)
        {
            // When a context is passed in, queries run on the caller's instance and the caller
            // keeps owning it. Otherwise this class creates its own context. This class does not
            // dispose the context in either case.
            if (db != null) _db = db; //usado para atualizar a mesma instância já existente (em caso de salvamento em lote)
            else _db = new DataBaseEntities(true);
        }

        /// <summary>
        /// Função utilizada para criar (ou atualizar) todos os Jobs das rotinas automáticas
        /// </summary>
        public void CreateJobs()
        {
            try
            {
                // Order matters here. A RegraDeNegocioException from any call ends the sequence at
                // the catch below, so the modules after it are not scheduled in that run. The
                // Botrix, Fusion and report methods turn a CrontabException into that exception.
                // Each call passes 0, so every stored configuration of each active module is
                // scheduled again.
                CreateUpdateJobAlertaFinanceiro(0);
                CreateUpdateJobCancelamentoDocumentos(0);
                CreateUpdateJobIntegracaoBotrix(0);
                CreateUpdateJobGiver(0);
                CreateUpdateJobFusion(0);
                CreateUpdateEnvioRelatorios(0);
                CreateUpdateJobIntegracaoRemessasRetornos(0);
                CreateUpdateJobRotinaEnvioMensagens(0);
            }
            catch (RegraDeNegocioException) { }
        }

        /// <summary>
        /// Função utilizada para criar (ou atualizar) os Jobs dos relatórios de Alerta Financeiro
        /// </summary>
        /// <param name="codConfiguracaoAlertaFinanceiro">Deixei a chamada como padrão ZERO, caso a Cod seja ZERO, significa que é para carregar todos os registros do banco de dados (NO CADASTRO), e caso contrário, significa que é para carregar apenas o registro que está sendo alterado no momento (NO ALTERAR)</param>
        public void CreateUpdateJobAlertaFinanceiro(int codConfiguracaoAlertaFinanceiro = 0)
        {
            // The module check sits outside the try, so its exceptions reach the caller. When the
            // module is inactive nothing is registered, and jobs already scheduled are left in
            // place.
            if (!_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.AlertaFinanceiro)) return;

            try
            {
                var expReport = PredicateBuilder.True<TAB_RotinasAutomaticasAlertaFinanceiro>();
                var queryReport = _db.TAB_RotinasAutomaticasAlertaFinanceiro.Select(caf => caf);

                if (codConfiguracaoAlertaFinanceiro > 0)
                    expReport = expReport.And(x => x.Cod == codConfiguracaoAlertaFinanceiro);

                // AsExpandable lets LinqKit expand the combined predicate so Entity Framework can
                // translate it. With a code of zero or less the predicate stays True and every
                // configuration is scheduled. Otherwise only the row with that Cod is scheduled,
                // and an empty list registers nothing.
                var configuracao = queryReport.AsExpandable().Where(expReport).ToList();

                if (configuracao != null)
                {
                    var recurringJobsAlertaFinanceiro = new RecurringJobManager();
                    var alertaFinanceiro = new Tarefas.RotinasAutomaticasAlertaFinanceiro();
                    MV_AlertaFinanceiro mv_AlertaFinanceiro;

                    List<int> codEmpresas = new List<int>();
                    List<string> horarios, horario;

                    string nomeJob = string.Empty;

                    //Obtém apenas uma vez os códigos das empresas.
                    codEmpresas = _db.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas.Select(emp => emp.CodEmpresas).ToList();

                    int horaFinal, minutoFinal;

                    foreach (var config in configuracao)
                    {
                        // HorarioEnvio is a '|' separated list of "HH:MM" entries. AddOrUpdate
                        // only touches the ids built from the current list. A time dropped from
                        // the list keeps its job until RemoveJobAlertaFinanceiro is called with
                        // the previous string.
                        horarios = config.HorarioEnvio.Split('|').ToList();
                        foreach (var horaMinuto in horarios)
                        {
                            // Each entry needs a ':' or horario[1] throws
                            // ArgumentOutOfRangeException, which the catch below does not handle.
                            // An empty HorarioEnvio splits into one empty entry and fails the same
                            // way, and a null one throws NullReferenceException.
                            horario = horaMinuto.Split(':').ToList();
                            horaFinal = horario[0].Int();
                            minutoFinal = horario[1].Int();

                            // This id must match the one rebuilt in RemoveJobAlertaFinanceiro
                            // character for character. For Cod 12 and "08:30|17:00" it yields
                            // "alertaFinanceiro_12_08_30" and "alertaFinanceiro_12_17_00". A time
                            // listed twice gives the same id, so it leaves a single job.
                            nomeJob = string.Format("alertaFinanceiro_{0}_{1}", config.Cod.ToString(), horaMinuto.Replace(":", "_"));

                            mv_AlertaFinanceiro = new MV_AlertaFinanceiro { CodRotinasAutomaticasAlertaFinanceiro = config.Cod, CodEmpresasConfiguracoes = codEmpresas };

                            // Hangfire evaluates and serializes the call's arguments at this
                            // point, when the job is registered. The company list inside
                            // mv_AlertaFinanceiro is therefore frozen into the job, and later
                            // changes to the company table reach the job only after this method
                            // runs again. Only the type and method of alertaFinanceiro are stored,
                            // not the instance. Cron.Daily(8, 30) gives "30 8 * * *", read in the
                            // server's local time zone.
                            recurringJobsAlertaFinanceiro.AddOrUpdate(nomeJob, () => alertaFinanceiro.MonitorarRotinasAutomaticasEnvioAlertaFinanceiro(mv_AlertaFinanceiro), Cron.Daily(horaFinal, minutoFinal), TimeZoneInfo.Local);
                        }
                    }
                }
            }
            catch (RegraDeNegocioException) { }
        }

        /// <summary>
        /// Função utilizada para remover o Job dos relatórios de Alerta Financeiro
        /// </summary>
        /// <param name="codConfiguracaoAlertaFinanceiro">Código da configuração da rotina automática</param>
        public void RemoveJobAlertaFinanceiro(int codConfiguracaoAlertaFinanceiro, string horarioEnvio)
        {
            try
            {
                // horarioEnvio must be the same string used when the jobs were created, since the
                // ids are rebuilt from it. A null string throws NullReferenceException, which is
                // not caught here.
                RecurringJobManager recurringJobsAlertaFinanceiro = new RecurringJobManager();
                List<string> horarios = horarioEnvio.Split('|').ToList();
                foreach (var horaMinuto in horarios)
                {
                    string nomeJob = string.Format("alertaFinanceiro_{0}_{1}", codConfiguracaoAlertaFinanceiro.ToString(), horaMinuto.Replace(":", "_"));
                    // RemoveIfExists does nothing for an id with no job. Removal has no module
                    // check, so it also works after the module is turned off.
                    recurringJobsAlertaFinanceiro.RemoveIfExists(nomeJob);
                }
            }
            catch (RegraDeNegocioException) { }
        }
        /// <summary>
        /// Função utilizada para criar (ou atualizar) os Jobs das rotinas de Envio de E-mail
        /// </summary>
        /// <param name="codRotinasAutomaticasEnvioEmail">Cod da rotina automatica de envio email</param>
        /// <param name="horarioEnvioEmail">Horario de envio do e-mail no formato HH:MM</param>
        public void CreateJobRotinasAutomaticasEnvioEmail(int codRotinasAutomaticasEnvioEmail, string horarioEnvioEmail)
        {
            try
            {
                // The record only gates the registration. The time used comes from
                // horarioEnvioEmail, not from the record.
                TAB_RotinasAutomaticasEnvioEmail tabRotinasAutomaticasEnvioEmail = new PesquisarRotinasAutomaticasEnvioEmail(_db).Pesquisar(codRotinasAutomaticasEnvioEmail);
                if (tabRotinasAutomaticasEnvioEmail != null)
                {
                    var recurringJobsEnvioEmail = new RecurringJobManager();
                    var rotinasAutomaticasEnvioEmail = new Tarefas.RotinasAutomaticasEnvioEmail();
                    var mvEnvioEmail = new MV_EnvioEmail();
                    mvEnvioEmail.CodRotinasAutomaticasEnvioEmail = codRotinasAutomaticasEnvioEmail;
                    mvEnvioEmail.HorarioEnvioEmail = horarioEnvioEmail;

                    // horarioEnvioEmail must be "HH:MM". Without ':' the index on
                    // horarioSeparado[1] throws, and that exception type is not caught below.
                    List<string> horarioSeparado = horarioEnvioEmail.Split(':').ToList();
                    int horarioEnvioEmailHora = horarioSeparado[0].Int();
                    int horarioEnvioEmailMinuto = horarioSeparado[1].Int();

                    // The id holds only the Cod, so each routine has exactly one job. A new time
                    // replaces the old schedule instead of adding a second one. mvEnvioEmail is
                    // serialized into the job at this point.
                    recurringJobsEnvioEmail.AddOrUpdate("envioEmail_" + codRotinasAutomaticasEnvioEmail.ToString(), () => rotinasAutomaticasEnvioEmail.MonitorarRotinasAutomaticasEnvioEmail(mvEnvioEmail), Cron.Daily(horarioEnvioEmailHora, horarioEnvioEmailMinuto), TimeZoneInfo.Local);
                }
            }
            catch (RegraDeNegocioException) { }
        }
        /// <summary>
        /// Removes the single e-mail job of a routine. Because the id has no time part, no time is
        /// needed to find it.
        /// </summary>
        public void RemoveJobRotinasAutomaticasEnvioEmail(int codRotinasAutomaticasEnvioEmail)
        {
            try
            {
                RecurringJobManager recurringJobsEnvioEmail = new RecurringJobManager();
                string nomeJob = "envioEmail_" + codRotinasAutomaticasEnvioEmail.ToString();
                recurringJobsEnvioEmail.RemoveIfExists(nomeJob);
            }
            catch (RegraDeNegocioException) { }
        }

        /// <summary>
        /// Função utilizada para criar (ou atualizar) os Jobs de Cancelamento de Documentos
        /// </summary>
        /// <param name="codConfiguracaoCancelamentoDocumentos">Deixei a chamada como padrão ZERO, caso a Cod seja ZERO, significa que é para carregar todos os registros do banco de dados (NO CADASTRO), e caso contrário, significa que é para carregar apenas o registro que está sendo alterado no momento (NO ALTERAR)</param>
        public void CreateUpdateJobCancelamentoDocumentos(int codConfiguracaoCancelamentoDocumentos = 0)
        {
            // The module check follows the same rules as the financial alert. Jobs of an inactive
            // module are not removed here.
            if (!_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.CancelamentoDocumentos)) return;

            try
            {
                var expReport = PredicateBuilder.True<TAB_RotinasAutomaticasCancelamentoDocumentos>();
                var queryReport = _db.TAB_RotinasAutomaticasCancelamentoDocumentos.Select(cancDocs => cancDocs);

                if (codConfiguracaoCancelamentoDocumentos > 0)
                    expReport = expReport.And(x => x.Cod == codConfiguracaoCancelamentoDocumentos);

                var configuracao = queryReport.AsExpandable().Where(expReport).ToList();

                if (configuracao != null)
                {
                    var recurringJobsCancelamentoDocumentos = new RecurringJobManager();
                    var cancelamentoDocumentos = new Tarefas.RotinasAutomaticasCancelamentoDocumentos();

                    List<int> codEmpresas = new List<int>();
                    List<string> horarios, horario;

                    string nomeJob = string.Empty;

                    //Obtém apenas uma vez os códigos das empresas.
                    codEmpresas = _db.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas.Select(emp => emp.CodEmpresas).ToList();

                    int horaFinal, minutoFinal;

                    foreach (var config in configuracao)
                    {
                        horarios = config.HorarioExecucao.Split('|').ToList();
                        foreach (var horaMinuto in horarios)
                        {
                            horario = horaMinuto.Split(':').ToList();
                            horaFinal = horario[0].Int();
                            minutoFinal = horario[1].Int();

                            // Cod 5 at "23:00" gives "cancelamentoDocumentos_5_23_00".
                            // RemoveJobCancelamentoDocumentos must build the same form.
                            nomeJob = string.Format("cancelamentoDocumentos_{0}_{1}", config.Cod.ToString(), horaMinuto.Replace(":", "_"));

                            // Only the code is stored as the job argument. Cron.Daily(23, 0) gives
                            // "0 23 * * *" in local time.
                            recurringJobsCancelamentoDocumentos.AddOrUpdate(nomeJob, () => cancelamentoDocumentos.MonitorarRotinasAutomaticasCancelamentoDocumentos(config.Cod), Cron.Daily(horaFinal, minutoFinal), TimeZoneInfo.Local);
                        }
                    }
                }
            }
            catch (RegraDeNegocioException) { }
        }

        /// <summary>
        /// Função utilizada para remover o Job de Cancelamento de Documentos
        /// </summary>
        /// <param name="codConfiguracaoCancelamentoDocumentos">Código da configuração da rotina automática</param>
        /// <param name="horarioEnvio">Array de horários de cancelamento para remoção dos jobs correspondentes</param>
        public void RemoveJobCancelamentoDocumentos(int codConfiguracaoCancelamentoDocumentos, string horarioEnvio)
        {
            try
            {
                RecurringJobManager recurringJobsCancelamentoDocumentos = new RecurringJobManager();
                List<string> horarios = horarioEnvio.Split('|').ToList();
                foreach (var horaMinuto in horarios)
                {
                    // The ids are rebuilt from horarioEnvio, so it must hold the times the jobs
                    // were created with.
                    string nomeJob = string.Format("cancelamentoDocumentos_{0}_{1}", codConfiguracaoCancelamentoDocumentos.ToString(), horaMinuto.Replace(":", "_"));
                    recurringJobsCancelamentoDocumentos.RemoveIfExists(nomeJob);
                }
            }
            catch (RegraDeNegocioException) { }
        }

        /// <summary>
        /// Função utilizada para criar (ou atualizar) os Jobs de Consulta Dados Botrix
        /// </summary>
        /// <param name="codRotinasAutomaticasBotrixConjuntoDadosExpressao">Deixei a chamada como padrão ZERO, caso a Cod seja ZERO, significa que é para carregar todos os registros do banco de dados (NO CADASTRO), e caso contrário, significa que é para carregar apenas o registro que está sendo alterado no momento (NO ALTERAR)</param>
        public void CreateUpdateJobIntegracaoBotrix(int codRotinasAutomaticasBotrixConjuntoDadosExpressao = 0)
        {
            if (!_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.ConsultaDadosBotrix))
            {
                return;
            }

            try
            {
                var expReport = PredicateBuilder.True<TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao>();
                var queryReport = _db.TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao.Select(conjunto => conjunto);

                if (codRotinasAutomaticasBotrixConjuntoDadosExpressao > 0)
                    expReport = expReport.And(x => x.Cod == codRotinasAutomaticasBotrixConjuntoDadosExpressao);

                var listaConjuntoExpressao = queryReport.AsExpandable().Where(expReport).ToList();

                if (listaConjuntoExpressao != null)
                {
                    RecurringJobManager recurringJobs = new RecurringJobManager();
                    Tarefas.RotinasAutomaticasBotrixConjuntoDados taskBotrixConuntoDadosExpressao = new Tarefas.RotinasAutomaticasBotrixConjuntoDados();

                    string nomeJob = string.Empty;

                    foreach (var conjuntoDadosExpressao in listaConjuntoExpressao)
                    {
                        nomeJob = string.Format("botrixConjuntoDadosExpressao_{0}", conjuntoDadosExpressao.Cod.ToString());

                        //ExpressaoCrontab possui em si a expressão crontab, preenchida no momento de inserir o registro
                        recurringJobs.AddOrUpdate(nomeJob, () => taskBotrixConuntoDadosExpressao.MonitorarRotinasAutomaticasBotrixConjuntoDadosExpressao(conjuntoDadosExpressao.Cod), conjuntoDadosExpressao.ExpressaoCrontab, TimeZoneInfo.Local);
                    }
                }
            }
            catch (CrontabException ex)
            {
                // The exception is rethrown with the same message so that callers handling
                // RegraDeNegocioException, such as CreateJobs, receive an invalid cron expression
                // as a business error.
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <summary>
        /// Função utilizada para remover o Job de Consulta Dados Botrix
        /// </summary>
        /// <param name="codRotinasAutomaticasBotrixConjuntoDadosExpressao">Código da configuração da rotina automática</param>
        public void RemoveJobIntegracaoBotrix(int codRotinasAutomaticasBotrixConjuntoDadosExpressao)
        {
            try
            {
                RecurringJobManager recurringJobs = new RecurringJobManager();
                string nomeJob = string.Format("botrixConjuntoDadosExpressao_{0}", codRotinasAutomaticasBotrixConjuntoDadosExpressao.ToString());
                recurringJobs.RemoveIfExists(nomeJob);
            }
            catch (CrontabException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <summary>
        /// Função utilizada para criar (ou atualizar) os Jobs de Rotinas SQL.
        /// </summary>
        /// <param name="codRotinasAutomaticasRotinasSQL">Deixei a chamada como padrão ZERO, caso a codRotinasAutomaticasRotinasSQL seja ZERO, significa que é para carregar todos os registros do banco de dados (NO CADASTRO), e caso contrário, significa que é para carregar apenas o registro que está sendo alterado no momento (NO ALTERAR)</param>
        public void CreateUpdateJobRotinaSQL(int codRotinasAutomaticasRotinasSQL = 0)
        {
            if (!_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.RotinasSQL)) return;

            try
            {
                var expReport = PredicateBuilder.True<TAB_RotinasAutomaticasRotinasSQL>();
                var queryReport = _db.TAB_RotinasAutomaticasRotinasSQL.Select(rotina => rotina);

                if (codRotinasAutomaticasRotinasSQL > 0)
                    expReport = expReport.And(x => x.Cod == codRotinasAutomaticasRotinasSQL);

                var listaRotinas = queryReport.AsExpandable().Where(expReport).ToList();

                if (listaRotinas != null)
                {
                    RecurringJobManager recurringJobs = new RecurringJobManager();
                    RotinasAutomaticasRotinasSQL taskRotinasSQL = new RotinasAutomaticasRotinasSQL();

                    string nomeJob = string.Empty;

                    foreach (var rotina in listaRotinas)
                    {
                        // The id is the prefix plus Cod, e.g. "rotinaSQL_7". RemoveJobRotinaSQL
                        // rebuilds it from the same constant.
                        nomeJob = string.Format("{0}{1}", jobRotinas, rotina.Cod.ToString());
                        recurringJobs.AddOrUpdate(nomeJob, () => taskRotinasSQL.MonitorarRotinasAutomaticasRotinasSQL(rotina.Cod), rotina.ExpressaoCrontab, TimeZoneInfo.Local);
                    }
                }
            }
            catch (CrontabException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <summary>
        /// Função utilizada para remover o Job de Rotinas SQL.
        /// </summary>
        /// <param name="codRotinasAutomaticasRotinaSQL">Código da configuração da rotina automática</param>
        public void RemoveJobRotinaSQL(int codRotinasAutomaticasRotinaSQL)
        {
            try
            {
                RecurringJobManager recurringJobs = new RecurringJobManager();
                string nomeJob = string.Format("{0}{1}", jobRotinas, codRotinasAutomaticasRotinaSQL.ToString());
                recurringJobs.RemoveIfExists(nomeJob);
            }
            catch (CrontabException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <summary>
        /// Método que cria (ou edita) os jobs para a verificação e envio da seção Giver
        /// </summary>
        /// <param name="codConfiguracaoGiver">O código da configuração da Seção Giver</param>
        public void CreateUpdateJobGiver(int codConfiguracaoGiver = 0)
        {
            if (!_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.SecaoGiver)) return;

            try
            {
                var expReport = PredicateBuilder.True<MV_Giver>();
                // The projection runs in the database, and the predicate on MV_Giver.Cod is
                // translated back to the table column. CodNaturezasOperacoes is not filtered by
                // configuration, so every configuration carries every nature code in the table.
                var queryReport = _db.TAB_RotinasAutomaticasGiver
                    .Select(rag => new MV_Giver
                    {
                        Cod = rag.Cod,
                        CodEmpresas = rag.CodEmpresas,
                        HorarioEnvio = rag.HorarioEnvio,
                        CodNaturezasOperacoes = _db.TAB_RotinasAutomaticasGiverNaturezasOperacoes.Select(nat => nat.Cod).ToList()
                    });

                if (codConfiguracaoGiver > 0)
                    expReport = expReport.And(x => x.Cod == codConfiguracaoGiver);

                // There is no null check here because ToList always returns a list. An empty list
                // registers nothing.
                var listaGiver = queryReport.AsExpandable().Where(expReport).ToList();

                var recurringJobs = new RecurringJobManager();
                var rotinasAutomaticasGiver = new RotinasAutomaticasGiver();

                string nomeJob = string.Empty;

                foreach (var mvGiver in listaGiver)
                {
                    // HorarioEnvio uses the same "HH:MM|HH:MM" format as the financial alert, with
                    // the same failure on an entry without ':'.
                    var horarios = mvGiver.HorarioEnvio.Split('|').ToList();
                    foreach (var horaMinuto in horarios)
                    {
                        var horario = horaMinuto.Split(':').ToList();
                        int horaFinal = horario[0].Int();
                        int minutoFinal = horario[1].Int();

                        // The id must match RemoveJobGiver, e.g. "giver_2_09_15" for Cod 2 at
                        // "09:15".
                        nomeJob = string.Format("giver_{0}_{1}", mvGiver.Cod.ToString(), horaMinuto.Replace(":", "_"));

                        // The whole mvGiver, including both code lists, is serialized into the job
                        // here. Changes to those tables therefore need this method to run again.
                        recurringJobs.AddOrUpdate(nomeJob, () => rotinasAutomaticasGiver.MonitorarRotinasAutomaticasEnvioGiver(mvGiver), Cron.Daily(horaFinal, minutoFinal), TimeZoneInfo.Local);
                    }
                }
            }
            catch (RegraDeNegocioException) { }
        }

        /// <summary>
        /// Função utilizada para remover o Job da Seção Giver.
        /// </summary>
        /// <param name="codConfiguracaoGiver">Código da configuração da Seção Giver</param>
        public void RemoveJobGiver(int codConfiguracaoGiver, string horarioEnvio)
        {
            try
            {
                RecurringJobManager recurringJobs = new RecurringJobManager();
                List<string> horarios = horarioEnvio.Split('|').ToList();
                string nomeJob = string.Empty;
                foreach (var horaMinuto in horarios)
                {
                    nomeJob = string.Format("giver_{0}_{1}", codConfiguracaoGiver.ToString(), horaMinuto.Replace(":", "_"));
                    recurringJobs.RemoveIfExists(nomeJob);
                }
            }
            catch (RegraDeNegocioException) { }
        }

        /// <summary>
        /// Método que cria (ou edita) os jobs para a verificação e envio da seção Fusion
        /// </summary>
        /// <param name="codRotinasAutomaticasFusion">O código da rotina automática.</param>
        public void CreateUpdateJobFusion(int codRotinasAutomaticasFusion = 0)
        {
            if (!_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.Fusion)) return;

            try
            {
                var expReport = PredicateBuilder.True<TAB_RotinasAutomaticasFusion>();
                var queryReport = _db.TAB_RotinasAutomaticasFusion.Select(rotina => rotina);

                if (codRotinasAutomaticasFusion > 0)
                    expReport = expReport.And(x => x.Cod == codRotinasAutomaticasFusion);

                var listaRotinas = queryReport.AsExpandable().Where(expReport).ToList();

                if (listaRotinas != null)
                {
                    RecurringJobManager recurringJobs = new RecurringJobManager();
                    RotinasAutomaticasFusion taskRotinasAutomaticasFusion = new RotinasAutomaticasFusion();

                    string nomeJob = string.Empty;

                    foreach (var rotina in listaRotinas)
                    {
                        nomeJob = string.Format("{0}{1}", jobFusion, rotina.Cod.ToString());
                        // For Cod 9 the id is "fusion_9", which matches RemoveJobFusion.
                        recurringJobs.AddOrUpdate(nomeJob, () => taskRotinasAutomaticasFusion.MonitorarRotinasAutomaticasEnvioFusion(rotina.Cod), rotina.ExpressaoCrontab, TimeZoneInfo.Local);
                    }
                }
            }
            catch (CrontabException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <summary>
        /// Função utilizada para remover o Job do Fusion.
        /// </summary>
        /// <param name="codRotinasAutomaticasFusion">Código da rotina automática.</param>
        public void RemoveJobFusion(int codRotinasAutomaticasFusion)
        {
            try
            {
                RecurringJobManager recurringJobs = new RecurringJobManager();
                string nomeJob = string.Format("{0}{1}", jobFusion, codRotinasAutomaticasFusion.ToString());
                recurringJobs.RemoveIfExists(nomeJob);
            }
            catch (CrontabException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <summary>
        /// Método que cria (ou edita) os jobs para a verificação e envio de Relatórios.
        /// </summary>
        /// <param name="codRotinasAutomaticasEnvioRelatorios">O código da rotina automática.</param>
        public void CreateUpdateEnvioRelatorios(int codRotinasAutomaticasEnvioRelatorios = 0)
        {
            if (!_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.EnvioRelatorios)) return;

            try
            {
                var expReport = PredicateBuilder.True<TAB_RotinasAutomaticasEnvioRelatorios>();
                var queryReport = _db.TAB_RotinasAutomaticasEnvioRelatorios.Select(rotina => rotina);

                if (codRotinasAutomaticasEnvioRelatorios > 0)
                    expReport = expReport.And(x => x.Cod == codRotinasAutomaticasEnvioRelatorios);

                var listaRotinas = queryReport.AsExpandable().Where(expReport).ToList();

                if (listaRotinas != null)
                {
                    RecurringJobManager recurringJobs = new RecurringJobManager();
                    RotinasAutomaticasEnvioRelatorios taskRotinasAutomaticasEnvioRelatorios = new RotinasAutomaticasEnvioRelatorios();

                    string nomeJob = string.Empty;

                    foreach (var rotina in listaRotinas)
                    {
                        // The constant has no trailing underscore, so Cod 12 gives
                        // "Envio_Relatorios12". RemoveJobRotinasAutomaticasEnvioRelatorios builds
                        // the same form.
                        nomeJob = string.Format("{0}{1}", jobEnvioRelatorios, rotina.Cod.ToString());
                        recurringJobs.AddOrUpdate(nomeJob, () => taskRotinasAutomaticasEnvioRelatorios.MonitorarRotinasAutomaticasEnvioRelatorios(rotina.Cod), rotina.ExpressaoCrontab, TimeZoneInfo.Local);
                    }
                }
            }
            catch (CrontabException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
            catch (ArgumentException ex)
            {
                throw new ArgumentException(ex.Message);
            }
        }

        /// <summary>
        /// Função utilizada para remover o Job do Envio de Relatórios.
        /// </summary>
        /// <param name="codRotinasAutomaticasEnvioRelatorios">Código da rotina automática.</param>
        public void RemoveJobRotinasAutomaticasEnvioRelatorios(int codRotinasAutomaticasEnvioRelatorios)
        {
            try
            {
                RecurringJobManager recurringJobs = new RecurringJobManager();
                string nomeJob = string.Format("{0}{1}", jobEnvioRelatorios, codRotinasAutomaticasEnvioRelatorios.ToString());
                recurringJobs.RemoveIfExists(nomeJob);
            }
            catch (CrontabException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <summary>
        /// Função utilizada para criar (ou atualizar) os Jobs de Rotinas Conciliadoras de Cartões.
        /// </summary>
        /// <param name="codRotinaConciliadoraCartoes">Deixei a chamada como padrão ZERO, caso a Cod seja ZERO, significa que é para carregar todos os registros do banco de dados (NO CADASTRO), e caso contrário, significa que é para carregar apenas o registro que está sendo alterado no momento (NO ALTERAR)</param>
        public void CreateUpdateJobRotinaConciliadoraCartoes(int codRotinaConciliadoraCartoes = 0)
        {
            // Any one of the three card reconciliation modules is enough to schedule these jobs.
            if (!(_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.ConciliadoraCartoesCompleta) || _db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.ConciliadoraCartoesM2M) || _db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.ConciliadoraCartoesCallelin))) return;

            try
            {
                var expReport = PredicateBuilder.True<TAB_RotinasAutomaticasConciliadoraCartoes>();
                var queryReport = _db.TAB_RotinasAutomaticasConciliadoraCartoes.Select(rot => rot);

                if (codRotinaConciliadoraCartoes > 0)
                    expReport = expReport.And(x => x.Cod == codRotinaConciliadoraCartoes);

                var listaRotinas = queryReport.AsExpandable().Where(expReport).ToList();

                if (listaRotinas != null)
                {
                    RecurringJobManager recurringJobs = new RecurringJobManager();
                    RotinasAutomaticasConciliadoraCartoes taskRotina = new RotinasAutomaticasConciliadoraCartoes();

                    string nomeJob = string.Empty;

                    foreach (var rotina in listaRotinas)
                    {
                        // The id is "rotinaConciliadorasCartoes_" plus Cod, as rebuilt in
                        // RemoveJobRotinaConciliadoraCartoes.
                        nomeJob = string.Format("{0}{1}", jobRotinaConciliadorasCartoes, rotina.Cod.ToString());
                        recurringJobs.AddOrUpdate(nomeJob, () => taskRotina.MonitorarRotinasAutomaticasConciliadoraCartoes(rotina.Cod), rotina.ExpressaoCrontab, TimeZoneInfo.Local);
                    }
                }
            }
            catch (CrontabException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <summary>
        /// Função utilizada para remover o Job de Rotinas Conciliadoras de Cartões
        /// </summary>
        /// <param name="codRotinaConciliadoraCartoes">Código da configuração da rotina automática</param>
        public void RemoveJobRotinaConciliadoraCartoes(int codRotinaConciliadoraCartoes)
        {
            try
            {
                RecurringJobManager recurringJobs = new RecurringJobManager();
                string nomeJob = string.Format("{0}{1}", jobRotinaConciliadorasCartoes, codRotinaConciliadoraCartoes.ToString());
                recurringJobs.RemoveIfExists(nomeJob);
            }
            catch (CrontabException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }

        }



        /// <summary> 
        /// Função utilizada para criar (ou atualizar) os Jobs de Rotinas de Lançamento de CT-e.
        /// </summary>
        /// <param name="codRotinasAutomaticasLancamentoCte">Deixei a chamada como padrão ZERO, caso a Cod seja ZERO, significa que é para carregar todos os registros do banco de dados (NO CADASTRO), e caso contrário, significa que é para carregar apenas o registro que está sendo alterado no momento (NO ALTERAR)</param>
        public void CreateUpdateJobLancamentoCte(int codRotinasAutomaticasLancamentoCte = 0)
        {
            try
            {
                if (_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.RotinasAutomaticasLancamentoCte))
                {
                    // Unlike the other create methods, a code of zero or less registers nothing
                    // here. Only one routine is handled per call.
                    if (codRotinasAutomaticasLancamentoCte > 0)
                    {
                        // Find returns null for a code with no row, and then nothing is
                        // registered.
                        var rotina = _db.TAB_RotinasAutomaticasLancamentoCte.Find(codRotinasAutomaticasLancamentoCte);
                        if (rotina != null)
                        {
                            var recurringJobs = new RecurringJobManager();
                            Tarefas.RotinasAutomaticasLancamentoCte taskLancamentoCte = new Tarefas.RotinasAutomaticasLancamentoCte();
                            int codRotina = rotina.Cod;
                            // The id is "LancamentoCTE_" plus the code, e.g. "LancamentoCTE_3".
                            var nomeJob = string.Format("{0}{1}", jobLancamentoCte, codRotina);

                            // This overload takes the time zone through RecurringJobOptions. The
                            // schedule is still read in server local time, as in the other
                            // methods.
                            recurringJobs.AddOrUpdate(nomeJob, () => taskLancamentoCte.MonitorarRotinasAutomaticasLancamentoCte(codRotina), rotina.ExpressaoCrontab, new RecurringJobOptions { TimeZone = TimeZoneInfo.Local });
                        }
                    }
                }
            }
            catch (CrontabException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        public void MonitorarRotinasAutomaticasLancamentoCte(CancellationToken cancellationToken)
        {
            var timeout = 1; //Defina o tempo máximo de execução aqui em minutos

            var sw = Stopwatch.StartNew();

            while (!cancellationToken.IsCancellationRequested)
            {
                if (sw.Elapsed.TotalMinutes >= timeout)
                {
                    throw new OperationCanceledException(cancellationToken);
                }
                Thread.Sleep(1000); //Verifica a cada segundo
            }
        }

        /// <summary>
        /// Função utilizada para remover o Job de Rotinas de Lançamento de CT-e
        /// </summary>
        /// <param name="codRotinasAutomaticasLancamentoCte">Código da configuração da rotina automática</param>
        public void RemoveJobLancamentoCte(int codRotinasAutomaticasLancamentoCte)
        {
            try
            {
                var recurringJobs = new RecurringJobManager();
                // Concatenation gives the same id as the string.Format in
                // CreateUpdateJobLancamentoCte.
                var nomeJob = jobLancamentoCte + codRotinasAutomaticasLancamentoCte;
                recurringJobs.RemoveIfExists(nomeJob);
            }
            catch (CrontabException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <summary>
        /// Função utilizada para criar (ou atualizar) os Jobs de Integrações de Remessa e Retornos Bancários
        /// </summary>
        /// <param name="codRotinasAutomaticas">Deixei a chamada como padrão ZERO, caso a Cod seja ZERO, significa que é para carregar todos os registros do banco de dados (NO CADASTRO), e caso contrário, significa que é para carregar apenas o registro que está sendo alterado no momento (NO ALTERAR)</param>
        public void CreateUpdateJobIntegracaoRemessasRetornos(int codRotinasAutomaticas = 0)
        {
            if (!_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.IntegracoesRemessasRetornos)) return;

            try
            {
                var expReport = PredicateBuilder.True<TAB_RotinasAutomaticasIntegracaoRemessasRetornos>();
                var queryReport = _db.TAB_RotinasAutomaticasIntegracaoRemessasRetornos.Select(irr => irr);
                if (codRotinasAutomaticas > 0)
                    expReport = expReport.And(x => x.Cod == codRotinasAutomaticas);

                var configuracao = queryReport.AsExpandable().Where(expReport).ToList();

                if (configuracao != null)
                {
                    var recurringJobs = new RecurringJobManager();
                    Tarefas.RotinasAutomaticasIntegracaoRemessasRetornos integracaoRemessasRetornos = new Tarefas.RotinasAutomaticasIntegracaoRemessasRetornos();
                    var nomeJob = string.Empty;
                    var expressaoCrontab = string.Empty;
                    foreach (var configuracoes in configuracao)
                    {
                        // The id is "integracaoRemessasRetornos_" plus Cod.
                        // RemoveJobIntegracaoRemessasRetornos builds the same string from the
                        // entity.
                        nomeJob = string.Format("integracaoRemessasRetornos_{0}", configuracoes.Cod);

                        expressaoCrontab = configuracoes.ExpressaoCrontab;
                        recurringJobs.AddOrUpdate(nomeJob, () => integracaoRemessasRetornos.MonitorarRotinasAutomaticasIntegracaoRemessasRetornos(configuracoes.Cod), expressaoCrontab, TimeZoneInfo.Local);
                    }
                }
            }
            catch (RegraDeNegocioException) { }
        }

        /// <summary>
        /// Função utilizada para remover o Job de Integrações de Remessa e Retornos Bancários
        /// </summary>
        /// <param name="tabRotinasAutomaticasIntegracaoRemessasRetornos">Entidade que deseja remover a rotina</param>
        public void RemoveJobIntegracaoRemessasRetornos(TAB_RotinasAutomaticasIntegracaoRemessasRetornos tabRotinasAutomaticasIntegracaoRemessasRetornos)
        {
            try
            {
                RecurringJobManager recurringJobsEnvioEmail = new RecurringJobManager();
                // Only the entity's Cod is read. A null entity throws NullReferenceException,
                // which the catch below does not handle.
                string nomeJob = string.Format("integracaoRemessasRetornos_{0}", tabRotinasAutomaticasIntegracaoRemessasRetornos.Cod);
                recurringJobsEnvioEmail.RemoveIfExists(nomeJob);
            }
            catch (RegraDeNegocioException) { }
        }
        /// <summary>
        /// Função utilizada para criar (ou atualizar) os Jobs de Rotina de Envio de Mensagens
        /// </summary>
        /// <param name="codRotinasAutomaticas">Deixei a chamada como padrão ZERO, caso a Cod seja ZERO, significa que é para carregar todos os registros do banco de dados (NO CADASTRO), e caso contrário, significa que é para carregar apenas o registro que está sendo alterado no momento (NO ALTERAR)</param>
        public void CreateUpdateJobRotinaEnvioMensagens(int codRotinasAutomaticas = 0)
        {
            if (!_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.RotinaEnvioDeMensagensPorWhatsApp)) return;

            try
            {
                var expReport = PredicateBuilder.True<TAB_RotinasAutomaticasEnvioMensagens>();
                var queryReport = _db.TAB_RotinasAutomaticasEnvioMensagens.Select(raem => raem);
                if (codRotinasAutomaticas > 0)
                    expReport = expReport.And(x => x.Cod == codRotinasAutomaticas);

                var configuracao = queryReport.AsExpandable().Where(expReport).ToList();

                if (configuracao != null)
                {
                    var recurringJobs = new RecurringJobManager();
                    Tarefas.RotinasAutomaticasEnvioMensagens rotinasAutomaticasEnvioMensagens = new Tarefas.RotinasAutomaticasEnvioMensagens();
                    var nomeJob = string.Empty;
                    var expressaoCrontab = string.Empty;
                    foreach (var configuracoes in configuracao)
                    {
                        // For Cod 4 the id is "Envio_Mensagens_4". It must match
                        // RemoveJobRotinaEnvioMensagens.
                        nomeJob = string.Format("{0}{1}", "Envio_Mensagens_", configuracoes.Cod.ToString());

                        expressaoCrontab = configuracoes.ExpressaoCrontab;
                        recurringJobs.AddOrUpdate(nomeJob, () => rotinasAutomaticasEnvioMensagens.MonitorarRotinasAutomaticasEnvioMensagens(configuracoes.Cod), expressaoCrontab, TimeZoneInfo.Local);
                    }
                }
            }
            catch (RegraDeNegocioException) { }
        }

        /// <summary>
        /// Função utilizada para remover o Job de Rotinas de Envio de Mensagens
        /// </summary>
        /// <param name="tabRotinasAutomaticasEnvioMensagens">Entidade que deseja remover a rotina</param>
        public void RemoveJobRotinaEnvioMensagens(TAB_RotinasAutomaticasEnvioMensagens tabRotinasAutomaticasEnvioMensagens)
        {
            try
            {
                RecurringJobManager recurringJobsEnvioEmail = new RecurringJobManager();
                // Only Cod of the entity is read, so a detached entity with the right Cod is
                // enough. A null one throws NullReferenceException.
                string nomeJob = string.Format("{0}{1}", "Envio_Mensagens_", tabRotinasAutomaticasEnvioMensagens.Cod.ToString());
                recurringJobsEnvioEmail.RemoveIfExists(nomeJob);
            }
            catch (RegraDeNegocioException) { }
        }

        /// <summary>
        /// Função utilizada para criar (ou atualizar) os Jobs de Rotinas de Envio de XML Acode.
        /// </summary>
        /// <param name="codRotinaEnvioXmlAcode">Deixei a chamada como padrão ZERO, caso a Cod seja ZERO, significa que é para carregar todos os registros do banco de dados (NO CADASTRO), e caso contrário, significa que é para carregar apenas o registro que está sendo alterado no momento (NO ALTERAR)</param>
        public void CreateUpdateJobRotinaEnvioXmlAcode(int codRotinaEnvioXmlAcode = 0)
        {
            if (!_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.RotinaEnvioXmlAcode)) return;

            try
            {
                var expReport = PredicateBuilder.True<TAB_RotinasAutomaticasEnvioXmlAcode>();
                var queryReport = _db.TAB_RotinasAutomaticasEnvioXmlAcode.Select(rot => rot);

                if (codRotinaEnvioXmlAcode > 0)
                    expReport = expReport.And(x => x.Cod == codRotinaEnvioXmlAcode);

                var listaRotinas = queryReport.AsExpandable().Where(expReport).ToList();

                if (listaRotinas != null)
                {
                    RecurringJobManager recurringJobs = new RecurringJobManager();
                    RotinasAutomaticasEnvioXmlAcode taskRotina = new RotinasAutomaticasEnvioXmlAcode();

                    string nomeJob = string.Empty;

                    foreach (var rotina in listaRotinas)
                    {
                        // The id is jobRotinaEnvioXmlAcode plus Cod, as rebuilt in
                        // RemoveJobRotinaEnvioXmlAcode.
                        nomeJob = string.Format("{0}{1}", jobRotinaEnvioXmlAcode, rotina.Cod.ToString());
                        recurringJobs.AddOrUpdate(nomeJob, () => taskRotina.MonitorarRotinasAutomaticasEnvioXmlAcode(rotina.Cod), rotina.ExpressaoCrontab, TimeZoneInfo.Local);
                    }
                }
            }
            catch (CrontabException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }
        /// <summary>
        /// Função utilizada para remover o Job de Rotinas de Envio de XML Acode.
        /// </summary>
        /// <param name="codRotinaEnvioXmlAcode">Código da configuração da rotina automática</param>
        public void RemoveJobRotinaEnvioXmlAcode(int codRotinaEnvioXmlAcode)
        {
            try
            {
                RecurringJobManager recurringJobs = new RecurringJobManager();
                string nomeJob = string.Format("{0}{1}", jobRotinaEnvioXmlAcode, codRotinaEnvioXmlAcode.ToString());
                recurringJobs.RemoveIfExists(nomeJob);
            }
            catch (CrontabException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }
    }
}
