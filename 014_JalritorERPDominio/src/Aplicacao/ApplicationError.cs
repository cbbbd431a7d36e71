using System;
using System.Configuration;
using System.Diagnostics;
using Evvavex.Serialization.Json;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.API;
using Jalritor.Util.AppPortal;

namespace Jalritor.ERP.Dominio.Aplicacao
{
    /// <summary>
    /// Reports an error of the API to the App Portal (path in the setting UrlErro under the portal's
    /// address), with the database it came from. The report never throws: it is made from the callers' catch blocks, where the
    /// context may still be null, and a portal that can't be reached leaves it in the trace log.
    /// </summary>
    public class ApplicationError : UrlAppPortal
    {
        public ApplicationError() : base(true)
        {
        }

        private string UrlErro
        {
            get
            {
                var valor = ConfigurationManager.AppSettings["UrlErro"];
                return string.IsNullOrEmpty(valor) ? "api/Erro" : valor;
            }
        }

        /// <param name="aplicativo">the application the error came from; the web ERP's API unless named</param>
        public void EnviarErroPortal(DataBaseEntities db, string mensagem, string stackTrace, Aplicativo aplicativo = Aplicativo.ERP_JALRITOR_API)
        {
            try
            {
                Trace.TraceError("{0}: {1}{2}{3}", aplicativo, mensagem, Environment.NewLine, stackTrace);

                var dados = new
                {
                    Aplicativo = (int)aplicativo,
                    Banco = db?.Database.Connection.Database,
                    Mensagem = mensagem,
                    StackTrace = stackTrace,
                    Data = DateTime.Now
                };

                new Comunicacao(UrlApiAppPortal, UrlErro)
                    .asAuthenticationHeaderBasic(new TokenInterno().GerarTokenPortal(0))
                    .asTimeOut(5)
                    .PostJsonAsync(JsonHelper.SerializeObject(dados));
            }
            catch (Exception ex)
            {
                Trace.TraceWarning("The error report did not reach the App Portal: {0}", ex.Message);
            }
        }
    }
}
