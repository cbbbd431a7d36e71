/*
 * Fetches one certificate row by its key and throws a business-rule exception with a user message
 * when no row has that key.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Certificados
{
    using Repositorio;
    using Repositorio.ModelERP;
    using Util.UI.Mensagens.Exception;

    public class PesquisarCertificado
    {
        private DataBaseEntities db;

        public PesquisarCertificado(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public TAB_BancosCertificados Pesquisar(int Cod)
        {
            var certificado = db.TAB_BancosCertificados.Find(Cod);
            if (certificado == null)
                throw new RegraDeNegocioException("O certificado pesquisado não foi encontrado.");

            return certificado;
        }
    }
}
