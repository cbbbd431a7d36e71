/*
 * Deletes one link between a price-table assignment rule and a client situation. The row is found
 * by key, checked by Validar for deletion, and removed from the context, with an optional
 * immediate save.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Situacao
{
    public class ExcluirRegrasAtribuicaoTabelasPrecoSituacao
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A shared context lets the caller batch this removal with other changes. Without one, a
        /// new context is created.
        /// </summary>
        public ExcluirRegrasAtribuicaoTabelasPrecoSituacao(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }


        public void Excluir(int codRegrasSituacao, bool persisteEntidade = true)
        {
            TAB_RegrasAtribuicaoTabelasPrecoSituacao regrasAtribuicaoTabelasPrecoSituacao = _db.TAB_RegrasAtribuicaoTabelasPrecoSituacao.Find(codRegrasSituacao);

            // A missing key gives a business-rule error rather than a failed Remove.
            if (regrasAtribuicaoTabelasPrecoSituacao == null)
                throw new RegraDeNegocioException("Não foi possível remover, Situação não encontrada.");

            regrasAtribuicaoTabelasPrecoSituacao.Validar(TipoDeValidacao.Deletar, _db);

            _db.TAB_RegrasAtribuicaoTabelasPrecoSituacao.Remove(regrasAtribuicaoTabelasPrecoSituacao);

            // With false, nothing reaches the database until the caller calls SaveChanges on the
            // same context.
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
