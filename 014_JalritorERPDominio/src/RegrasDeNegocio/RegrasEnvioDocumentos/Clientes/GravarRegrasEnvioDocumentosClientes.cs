using RR = Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Clientes.Entidades;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Clientes
{
    /// <summary>
    /// Classe para gravar regras de envio de documentos - clientes
    /// </summary>
    public class GravarRegrasEnvioDocumentosClientes
    {
        /// <summary>
        /// Instância da classe de acesso aos dados
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// Construtor padrão da classe
        /// </summary>
        /// <param name="db">Repositório gerenciador da instância da classe</param>
        public GravarRegrasEnvioDocumentosClientes(DataBaseEntities db = null)
        {
            // A context passed in is shared, so the insert can be saved together with the caller's
            // other changes.
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Método para gravar uma determinada regra de envio de documentos
        /// </summary>
        /// <param name="mvRegrasEnvioDocumentosClientes">Registro que será gravado na base de dados</param>
        /// <param name="persisteEntidade">Indica se as alterações serão persistidas na base de dados</param>
        /// <returns>Registro que foi gravado na base de dados</returns>
        public RR.TAB_RegrasEnvioDocumentosClientes Gravar(MV_ClientesRegrasEnvioDocumentos mvRegrasEnvioDocumentosClientes, bool persisteEntidade)
        {
            // Only RegraDeNegocioException is caught. It is rethrown with the same message and the
            // original as inner exception, and any other exception passes through unchanged.
            try
            {
                RR.TAB_RegrasEnvioDocumentosClientes tabRegrasEnvioDocumentosClientes = new RR.TAB_RegrasEnvioDocumentosClientes();

                // This always inserts a new link. The Cod of the view model is never read, so
                // there is no update path.
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Inserir;

                // The navigation property takes precedence when set, so the link can point to a
                // rule still pending in the same context. Entity Framework fills the foreign key
                // on save. Otherwise the numeric code is used.
                if (mvRegrasEnvioDocumentosClientes.TAB_RegrasEnvioDocumentos != null)
                    tabRegrasEnvioDocumentosClientes.TAB_RegrasEnvioDocumentos = mvRegrasEnvioDocumentosClientes.TAB_RegrasEnvioDocumentos;
                else tabRegrasEnvioDocumentosClientes.CodRegrasEnvioDocumentos = mvRegrasEnvioDocumentosClientes.CodRegrasEnvioDocumentos;

                tabRegrasEnvioDocumentosClientes.CodClientes = mvRegrasEnvioDocumentosClientes.CodClientes;

                // Validation runs before Add, so a failing check leaves nothing added to the
                // context.
                tabRegrasEnvioDocumentosClientes.Validar(tipoDeValidacao, _db);

                _db.TAB_RegrasEnvioDocumentosClientes.Add(tabRegrasEnvioDocumentosClientes);
                

                // With persisteEntidade false the caller must call SaveChanges on this same
                // context.
                if (persisteEntidade)
                    _db.SaveChanges();

                return tabRegrasEnvioDocumentosClientes;

            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
