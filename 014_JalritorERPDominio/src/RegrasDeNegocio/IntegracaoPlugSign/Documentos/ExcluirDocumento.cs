using Jalritor.Util;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.Enumerados;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Documentos
{
    public class ExcluirDocumento
    {
        private DataBaseEntities db;

        /// <summary>
        /// Exclui o documento que está referenciado na base de dados, 
        /// e não irá mais ser necessário ser executado na plugsign, realiza as validações necessárias
        /// </summary>
        public ExcluirDocumento(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public void Excluir(int codOrigem, TipoDocumentoOrigem origem)
        {
            // Find takes the key values in the order the entity's composite key declares them, so
            // codOrigem must come before origem.
            var documento = db.TAB_AssinaturasEletronicasDocumentos.Find(codOrigem,origem);
            if (documento == null)
                throw new RegraDeNegocioException("Documento não encontrado para exclusão.");
            
            // Validation runs before Remove, so a failing rule throws before anything is changed
            // and nothing is saved.
            documento.Validar(TipoDeValidacao.Exclusao,db);

            db.TAB_AssinaturasEletronicasDocumentos.Remove(documento);
            db.SaveChanges();
        }
    }
}
