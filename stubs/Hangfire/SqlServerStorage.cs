// Plain stand-in for Hangfire.SqlServer (Hangfire.Core does not restore on net48 here): keeps the
// recurring jobs in a table of the storage's SQL Server database, so they outlive the process
// that registered them. Without a storage, or when it can't be reached, they are kept in memory
// only.
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Linq;
using Newtonsoft.Json;

namespace Hangfire
{
    internal static class SqlServerStorage
    {
        private const string Tabela = "[dbo].[HangfireRecurringJob]";

        public static string ConnectionString { get; private set; }

        public static void Usar(string connectionString)
        {
            ConnectionString = connectionString;
            Executar(c => new SqlCommand("if (object_id(N'" + Tabela + "') is null) exec(N'create table " + Tabela +
                " ([Id] nvarchar(200) not null primary key, [Tipo] nvarchar(max) not null, [Metodo] nvarchar(200) not null," +
                " [Parametros] nvarchar(max) not null, [Argumentos] nvarchar(max) not null, [Cron] nvarchar(100) not null, [Fuso] nvarchar(100) not null)')", c).ExecuteNonQuery());
        }

        public static void Gravar(RecurringJob job)
        {
            Executar(c =>
            {
                Apagar(c, job.Id);
                var comando = new SqlCommand("insert into " + Tabela + " ([Id], [Tipo], [Metodo], [Parametros], [Argumentos], [Cron], [Fuso]) values (@id, @tipo, @metodo, @parametros, @argumentos, @cron, @fuso)", c);
                comando.Parameters.AddWithValue("@id", job.Id);
                comando.Parameters.AddWithValue("@tipo", job.Job.Type.AssemblyQualifiedName);
                comando.Parameters.AddWithValue("@metodo", job.Job.Method.Name);
                comando.Parameters.AddWithValue("@parametros", JsonConvert.SerializeObject(job.Job.Method.GetParameters().Select(p => p.ParameterType.AssemblyQualifiedName)));
                comando.Parameters.AddWithValue("@argumentos", JsonConvert.SerializeObject(job.Job.Argumentos));
                comando.Parameters.AddWithValue("@cron", job.Cron);
                comando.Parameters.AddWithValue("@fuso", job.Fuso.Id);
                comando.ExecuteNonQuery();
            });
        }

        public static void Remover(string id)
        {
            Executar(c => Apagar(c, id));
        }

        /// <summary>
        /// The jobs kept in the storage (none without one); a job whose class or method is no
        /// longer found is left out.
        /// </summary>
        public static List<RecurringJob> Ler()
        {
            var jobs = new List<RecurringJob>();
            Executar(c =>
            {
                using (var leitor = new SqlCommand("select [Id], [Tipo], [Metodo], [Parametros], [Argumentos], [Cron], [Fuso] from " + Tabela, c).ExecuteReader())
                {
                    while (leitor.Read())
                    {
                        try
                        {
                            var job = Job.FromStorage(leitor.GetString(1), leitor.GetString(2),
                                JsonConvert.DeserializeObject<string[]>(leitor.GetString(3)), JsonConvert.DeserializeObject<string[]>(leitor.GetString(4)));
                            string cron = leitor.GetString(5);
                            jobs.Add(new RecurringJob(leitor.GetString(0), job, cron, RecurringJobManager.Agenda(cron), TimeZoneInfo.FindSystemTimeZoneById(leitor.GetString(6))));
                        }
                        catch (Exception ex)
                        {
                            Trace.TraceWarning("Hangfire: recurring job '{0}' of the storage left out: {1}", leitor.GetString(0), ex.Message);
                        }
                    }
                }
            });
            return jobs;
        }

        private static void Apagar(SqlConnection c, string id)
        {
            var comando = new SqlCommand("delete from " + Tabela + " where [Id] = @id", c);
            comando.Parameters.AddWithValue("@id", id);
            comando.ExecuteNonQuery();
        }

        private static void Executar(Action<SqlConnection> acao)
        {
            if (string.IsNullOrEmpty(ConnectionString)) return;
            try
            {
                using (var c = new SqlConnection(ConnectionString))
                {
                    c.Open();
                    acao(c);
                }
            }
            catch (Exception ex) when (ex is SqlException || ex is InvalidOperationException)
            {
                Trace.TraceWarning("Hangfire: the SQL Server storage was not reached: {0}", ex.Message);
            }
        }
    }
}
