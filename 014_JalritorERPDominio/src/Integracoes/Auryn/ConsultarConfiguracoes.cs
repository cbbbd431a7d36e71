using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.Integracoes.Auryn
{
    /// <summary>
    /// Reads the configuration of the order platform's integration (TAB_AurynConfiguracoes).
    /// </summary>
    public class ConsultarConfiguracoes
    {
        private DataBaseEntities _db;

        public ConsultarConfiguracoes(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// The integration's configuration; without one the integration cannot run and a business
        /// error is raised.
        /// </summary>
        public TAB_AurynConfiguracoes RetornaConfiguracao()
        {
            var configuracao = _db.TAB_AurynConfiguracoes.OrderBy(conf => conf.Cod).FirstOrDefault();
            if (configuracao == null)
                throw new RegraDeNegocioException("Configuração da integração Auryn não encontrada.");

            return configuracao;
        }
    }
}
