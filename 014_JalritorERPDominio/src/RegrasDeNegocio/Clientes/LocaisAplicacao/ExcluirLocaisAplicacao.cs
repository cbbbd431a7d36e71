/*
 * Deletes one application location by key: it loads the row, throws RegraDeNegocioException when
 * none exists, runs the entity's delete validation against the same context, then removes and
 * saves at once.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.LocaisAplicacao
{
    public class ExcluirLocaisAplicacao
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Passing a context lets the delete share a caller's unit of work; otherwise it gets its
        /// own.
        /// </summary>
        public ExcluirLocaisAplicacao(DataBaseEntities db = null)
        {
            _db = db == null ? new DataBaseEntities() : db;
        }

        public void Excluir(int codLocaisAplicacao)
        {
            var entidade = _db.TAB_ClientesLocaisAplicacao.Find(codLocaisAplicacao);

            if (entidade == null) throw new RegraDeNegocioException("Local de aplicação não encontrado para ser excluído.");

            entidade.Validar(Util.TipoDeValidacao.Excluir, _db);

            _db.TAB_ClientesLocaisAplicacao.Remove(entidade);
            _db.SaveChanges();
        }
    }
}
