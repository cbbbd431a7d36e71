/*
 * Removes one approver-status row by key after running the entity's delete validation. With a
 * shared context and persisteEntidade false, the removal stays pending until the caller calls
 * SaveChanges.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.AprovadoresStatus
{
    public class ExcluirAprovadoresStatus
    {
        private DataBaseEntities _db;

        public ExcluirAprovadoresStatus(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public void Excluir(int cod, bool persisteEntidade = false)
        {
            // Find returns null for an unknown key, and that is turned into a business-rule
            // exception before any validation runs.
            var alcadaLiberacoes = _db.TAB_OrdemCompraAprovadoresStatus.Find(cod);
            if (alcadaLiberacoes == null)
                throw new RegraDeNegocioException("Aprovador de liberação não encontrado para ser excluído.");

            // Realiza validações
            alcadaLiberacoes.Validar(TipoDeValidacao.Excluir, _db);

            _db.TAB_OrdemCompraAprovadoresStatus.Remove(alcadaLiberacoes);

            if (persisteEntidade) _db.SaveChanges();
        }
    }
}
