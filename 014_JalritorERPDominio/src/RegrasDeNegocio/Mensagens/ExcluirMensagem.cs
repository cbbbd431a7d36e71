/*
 * Deletes stored messages by key: each one is found, validated for deletion, removed and committed
 * with its own SaveChanges.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Mensagens
{
    public class ExcluirMensagem
    {
        DataBaseEntities db;
        public ExcluirMensagem( DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Throws when the key is missing. Validar runs before Remove, so a row that fails deletion
        /// validation stays untouched.
        /// </summary>
        public void Excluir(int cod)
        {
            TAB_Mensagens Mensagem = db.TAB_Mensagens.Find(cod);
            if (Mensagem == null) throw new RegraDeNegocioException("Mensagem não encontrada.");

            Mensagem.Validar( Util.TipoDeValidacao.Excluir, db);

            db.TAB_Mensagens.Remove(Mensagem);

            db.SaveChanges();
        }

        /// <summary>
        /// Each code commits on its own, so a failure stops the loop and leaves the earlier
        /// deletions saved.
        /// </summary>
        public void Excluir(List<int> cod)
        {
            foreach (int i in cod)
            {
                Excluir(i);
            }
        }
    }
}
