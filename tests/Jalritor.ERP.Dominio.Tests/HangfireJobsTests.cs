/*
 * Checks that a recurring email routine scheduled through Jobs is stored in Hangfire's SQL Server
 * tables with the expected cron and then runs on the job server. The constructor makes sure the
 * ERP database exists and creates the routines table from the model's own script. The test inserts
 * a routine row, starts HangfireBootstrapper on the fixture's port, schedules the job, reads its
 * cron, triggers it and polls the monitoring API for a success, stopping the bootstrapper at the
 * end.
 */
using System;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading;
using Hangfire;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The automatic routines' jobs on Hangfire's SQL Server storage in the ERP's database on the SQL Server stand-in:
    /// a routine scheduled through 014's Jobs is kept in Hangfire's tables and run by the job server that
    /// HangfireBootstrapper starts.
    /// </summary>
    public class HangfireJobsTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public HangfireJobsTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // This runs on the server-level connection because ERP may not exist yet, and the
                // IF NOT EXISTS guard lets each test's constructor repeat it on the shared fixture
                // server.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
                // The lazy [\s\S]*? stops at the first ');' after the table header, so only this
                // table's CREATE TABLE is taken; TrimEnd drops its semicolon so it can follow the
                // IF OBJECT_ID guard as one statement.
                var criar = Regex.Match(script, @"create table \[dbo\]\.\[TAB_RotinasAutomaticasEnvioEmail\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_RotinasAutomaticasEnvioEmail') IS NULL " + criar.Value.TrimEnd(';'));
            }
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        [Fact]
        public void EnvioDeEmailAgendadoPelosJobsFicaNasTabelasDoHangfireERodaNoServidorDeTarefas()
        {
            int cod;
            using (var db = Abrir())
            {
                var envio = db.TAB_RotinasAutomaticasEnvioEmail.Add(new TAB_RotinasAutomaticasEnvioEmail { JsonEmail = "[]", Tipo = TipoRotinasAutomaticasEnvioEmail.AlertaFinanceiro });
                db.SaveChanges();
                cod = envio.Cod;
            }

            // The data source uses SQL Server's host,port form to reach the fixture's port.
            HangfireBootstrapper.Instance.Start("127.0.0.1," + _servidor.Port, "ERP");
            try
            {
                using (var db = Abrir())
                    new Jobs(db).CreateJobRotinasAutomaticasEnvioEmail(cod, "08:30");
                string id = "envioEmail_" + cod;
                // The time "08:30" becomes the daily cron "30 8 * * *", meaning minute 30 of hour
                // 8.
                using (var conexao = JobStorage.Current.GetConnection())
                    Assert.Equal("30 8 * * *", conexao.GetAllEntriesFromHash("recurring-job:" + id)["Cron"]);

                // run now, as the dashboard's "trigger now" does
                new RecurringJobManager().Trigger(id);
                var monitor = JobStorage.Current.GetMonitoringApi();
                // This polls every 500 ms for up to 60 seconds, and if nothing succeeds in time,
                // the Single call below throws.
                var ate = DateTime.UtcNow.AddSeconds(60);
                while (monitor.SucceededListCount() == 0 && DateTime.UtcNow < ate) Thread.Sleep(500);
                var feito = monitor.SucceededJobs(0, 10).Select(j => j.Value.Job).Single();
                Assert.Equal("MonitorarRotinasAutomaticasEnvioEmail", feito.Method.Name);
                Assert.Equal(cod, ((RegrasDeNegocio.Hangfire.Tarefas.Entidades.MV_EnvioEmail)feito.Args[0]).CodRotinasAutomaticasEnvioEmail);
            }
            finally
            {
                // The bootstrapper is stopped in finally so the job server does not keep running
                // after a failed assertion.
                HangfireBootstrapper.Instance.Stop();
            }
        }
    }
}
