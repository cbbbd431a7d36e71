/*
 * Deletes one signature request row by primary key. It throws a RegraDeNegocioException when no
 * row exists, then runs the entity's deletion validation before removing the row and saving.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Solicitacoes
{
    public class ExcluirSolicitacoes
    {
        private DataBaseEntities db;

        /// <summary>
        /// When no context is given, the class creates its own.
        /// </summary>
        public ExcluirSolicitacoes(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public void Excluir(int cod)
        {
            var solicitacao = db.TAB_AssinaturasEletronicasDocumentosSolicitacoes.Find(cod);
            if (solicitacao == null)
                throw new RegraDeNegocioException("Solicitações de Assinatura não encontradas para exclusão.");

            solicitacao.Validar(TipoDeValidacao.Exclusao, db);
            db.TAB_AssinaturasEletronicasDocumentosSolicitacoes.Remove(solicitacao);
            db.SaveChanges();
        }        
    }
}
