/*
 * Creates a new link between a price-table assignment rule and a client category from the input
 * model. The rule is referenced either by its entity or by its key, and the link is checked with
 * Validar for saving. It is then added to the context and, if asked, saved at once. The new entity
 * is returned, so the caller can read its values after SaveChanges or keep working with it in the
 * same context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.CategoriaCliente.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.CategoriaCliente
{
    public class GravarRegrasAtribuicaoTabelasPrecoCategoriaCliente
    {
        private DataBaseEntities _db;

        public GravarRegrasAtribuicaoTabelasPrecoCategoriaCliente(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Only the rule reference and CodClientesCategoria are copied from the input. Cod and
        /// Descricao of the model are ignored, so every call adds a new row.
        /// </summary>
        public TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente Gravar(MV_RegrasAtribuicaoTabelasPrecoCategoriaCliente mvRegrasAtribuicaoTabelasPrecoCategoriaCliente, bool persisteEntidade)
        {
            try
            {
                TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente regrasAtribuicaoTabelasPrecoCategoriaCliente = new TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente();
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Salvar;

                // A rule entity set on the model is linked as an object. This lets a rule that was
                // only added to the same context, and has no key yet, be linked before either is
                // saved. Otherwise the rule key is copied as given.
                if (mvRegrasAtribuicaoTabelasPrecoCategoriaCliente.TAB_RegrasAtribuicaoTabelasPreco != null)
                    regrasAtribuicaoTabelasPrecoCategoriaCliente.TAB_RegrasAtribuicaoTabelasPreco = mvRegrasAtribuicaoTabelasPrecoCategoriaCliente.TAB_RegrasAtribuicaoTabelasPreco;
                else
                    regrasAtribuicaoTabelasPrecoCategoriaCliente.CodRegrasAtribuicaoTabelasPreco = mvRegrasAtribuicaoTabelasPrecoCategoriaCliente.CodRegrasAtribuicaoTabelasPreco;

                regrasAtribuicaoTabelasPrecoCategoriaCliente.CodClientesCategoria = mvRegrasAtribuicaoTabelasPrecoCategoriaCliente.CodClientesCategoria;

                // Validar runs before Add, so a rejected link is never placed in the context.
                regrasAtribuicaoTabelasPrecoCategoriaCliente.Validar(tipoDeValidacao, _db);

                _db.TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente.Add(regrasAtribuicaoTabelasPrecoCategoriaCliente);

                if (persisteEntidade)
                    _db.SaveChanges();

                return regrasAtribuicaoTabelasPrecoCategoriaCliente;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule errors are rethrown with the same message and the original as
                // inner exception. Other exceptions pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
