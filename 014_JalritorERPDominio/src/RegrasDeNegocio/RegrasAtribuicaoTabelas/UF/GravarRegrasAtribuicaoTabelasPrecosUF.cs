/*
 * Adds a state entry to a price-table rule. It fills a new entity from the transfer object,
 * preferring the rule reference over the rule key, and copies the state value. It then validates
 * for inclusion, adds the entity to the context, and saves only when persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.UF.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.UF
{
	public class GravarRegrasAtribuicaoTabelasPrecosUF
    {
        DataBaseEntities _db;

        public GravarRegrasAtribuicaoTabelasPrecosUF(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();

            else
                _db = db;
        }

        public TAB_RegrasAtribuicaoTabelasPrecoUF Gravar(MV_RegrasAtribuicaoTabelasPrecosUF mvRegrasAtribuicaoTabelasPrecoUF, bool persisteEntidade)
        {
            try
            {
                TAB_RegrasAtribuicaoTabelasPrecoUF smEstado = new TAB_RegrasAtribuicaoTabelasPrecoUF();

                Util.TipoDeValidacao validacao = Util.TipoDeValidacao.AoIncluir;

                // Setting the navigation reference lets Entity Framework resolve the rule key at
                // save time, including for a rule added in the same context.
                if (mvRegrasAtribuicaoTabelasPrecoUF.TAB_RegrasAtribuicaoTabelasPreco != null)
                    smEstado.TAB_RegrasAtribuicaoTabelasPreco = mvRegrasAtribuicaoTabelasPrecoUF.TAB_RegrasAtribuicaoTabelasPreco;
                else
                    smEstado.CodRegrasAtribuicaoTabelasPreco = mvRegrasAtribuicaoTabelasPrecoUF.CodRegrasAtribuicaoTabelasPreco;

                // The state value is copied as given, and any checks on it are left to Validar.
                smEstado.Estado = mvRegrasAtribuicaoTabelasPrecoUF.Estado;
                smEstado.Validar(validacao, _db);
                _db.TAB_RegrasAtribuicaoTabelasPrecoUF.Add(smEstado);

                if (persisteEntidade)
                    _db.SaveChanges();

                return smEstado;
            }

            catch (RegraDeNegocioException ex)
            {
                // Rewraps business-rule exceptions with the same message and the original as the
                // inner exception. Other exceptions are not caught.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
   }       
}
