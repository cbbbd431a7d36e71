/*
 * Loads message-sending configurations in two ways. One looks up by key and throws
 * RegraDeNegocioException when none exists. The other looks up by company, falling back to a
 * configuration with no company.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem
{
    public class PesquisarConfiguracaoEnvioMensagem
    {
        private DataBaseEntities db;
        public PesquisarConfiguracaoEnvioMensagem(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }
        public TAB_ConfiguradorEnvioMensagem Pesquisar(int cod)
        {
            var configuracao = db.TAB_ConfiguradorEnvioMensagem.Find(cod);

            if (configuracao == null)
                throw new RegraDeNegocioException("A Configuração de Envio de Mensagem pesquisada não foi encontrada.");

            return configuracao;
        }

        /// <summary>
        /// Pesquisa a configuração registrada com a empresa informada ou, na falta dela, uma que esteja sem empresa vinculada (cadastrada para todas as empresas).
        /// </summary>
        public TAB_ConfiguradorEnvioMensagem PesquisarConfiguracaoEnvioMensagemEmpresa(int codEmpresa)
        {
            // Descending order puts the company's own row ahead of a null one where nulls sort
            // lowest, as in SQL Server. For codEmpresa 5 with rows for 5 and for null, the row for
            // 5 is returned. With only the null row, that row is returned, and with neither, null.
            return db.TAB_ConfiguradorEnvioMensagem.Where(x => x.CodEmpresas == codEmpresa || x.CodEmpresas == null).OrderByDescending(x => x.CodEmpresas).FirstOrDefault();
        }
    }
}
