/*
 * Adds a new client link to a price-table rule. It copies either the rule reference or the rule
 * key, plus the client key, from the transfer object into a new entity. It then validates the
 * entity for inclusion and adds it to the context, saving at once only when persisteEntidade is
 * true. With false, the caller's shared context must save later.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Clientes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Clientes
{
    public class GravarRegrasAtribuicaoTabelasPrecoClientes
    {
        DataBaseEntities _db;

        public GravarRegrasAtribuicaoTabelasPrecoClientes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();

            else
                _db = db;
        }

        public TAB_RegrasAtribuicaoTabelasPrecoClientes Gravar(MV_RegrasAtribuicaoTabelasPrecoClientes mvRegrasAtribuicaoTabelasPrecoClientes, bool persisteEntidade)
        {
            try
            {
                TAB_RegrasAtribuicaoTabelasPrecoClientes smcliente = new TAB_RegrasAtribuicaoTabelasPrecoClientes();

                Util.TipoDeValidacao validacao = Util.TipoDeValidacao.AoIncluir;

                // When the transfer object carries the rule entity itself, the navigation property
                // is set, and Entity Framework fills in the rule key on save, even if the rule is
                // new in the same context. Otherwise the plain key is copied.
                if (mvRegrasAtribuicaoTabelasPrecoClientes.TAB_RegrasAtribuicaoTabelasPreco != null)
                    smcliente.TAB_RegrasAtribuicaoTabelasPreco = mvRegrasAtribuicaoTabelasPrecoClientes.TAB_RegrasAtribuicaoTabelasPreco;
                else
                    smcliente.CodRegrasAtribuicaoTabelasPreco = mvRegrasAtribuicaoTabelasPrecoClientes.CodRegrasAtribuicaoTabelasPreco;

                smcliente.CodClientes = mvRegrasAtribuicaoTabelasPrecoClientes.CodClientes;
                // Validation runs before Add, so an entity that fails it is never attached to the
                // context.
                smcliente.Validar(validacao, _db);
                _db.TAB_RegrasAtribuicaoTabelasPrecoClientes.Add(smcliente);

                if (persisteEntidade)
                    _db.SaveChanges();

                return smcliente;
            }
            catch (RegraDeNegocioException ex)
            {
                // Rethrows with the same message and wraps the original as the inner exception.
                // Exceptions of any other type pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }

        }
    }
}
