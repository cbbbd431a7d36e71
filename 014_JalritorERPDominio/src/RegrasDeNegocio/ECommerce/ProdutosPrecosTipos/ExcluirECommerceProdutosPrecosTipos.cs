/*
 * Deletes one TAB_ECommerceProdutosPrecosTipos row, looked up by key or passed in as an entity.
 * The entity first validates itself for deletion against _db. When persisteEntidade is false,
 * saving is left to the caller.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.ProdutosPrecosTipos
{
    public class ExcluirECommerceProdutosPrecosTipos
    {
        private DataBaseEntities _db;

        public ExcluirECommerceProdutosPrecosTipos(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public void Excluir(int codECommerceProdutosPrecosTipos, bool persisteEntidade = true)
        {
            // A missing key gives null from Find, which the entity overload turns into
            // RegraDeNegocioException.
            var tabECommerceProdutosPrecosTipos = _db.TAB_ECommerceProdutosPrecosTipos.Find(codECommerceProdutosPrecosTipos);

            Excluir(tabECommerceProdutosPrecosTipos, persisteEntidade);
        }

        public void Excluir(TAB_ECommerceProdutosPrecosTipos tabECommerceProdutosPrecosTipos, bool persisteEntidade)
        {
            if (tabECommerceProdutosPrecosTipos == null)
                throw new RegraDeNegocioException("Tabela de preço do e-commerce não encontrada para ser excluída.");
            
            // Validation runs before Remove, so a rule that throws leaves the row tracked and not
            // marked for deletion.
            tabECommerceProdutosPrecosTipos.Validar(TipoDeValidacao.Excluir, _db);

            _db.TAB_ECommerceProdutosPrecosTipos.Remove(tabECommerceProdutosPrecosTipos);
            if (persisteEntidade)
                _db.SaveChanges();
        }

    }
}
