/*
 * Adds a link between a price-table assignment rule and a client fiscal activity from the view
 * model. The entity is built, validated as an insertion against the same context, then added. With
 * persisteEntidade false, the save is left to the caller, so the link can be committed together
 * with a rule pending in the same context.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.AtividadeFiscal.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.AtividadeFiscal
{
    public class GravarRegrasAtribuicaoTabelasPrecoAtividadeFiscal
    {
        private DataBaseEntities _db;
        public GravarRegrasAtribuicaoTabelasPrecoAtividadeFiscal(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal Gravar(MV_RegrasAtribuicaoTabelasPrecoAtividadeFiscal mvRegrasAtribuicaoTabelasPrecoAtividadeFiscal, bool persisteEntidade)
        {
            try
            {
                TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal taAtv = new TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal();
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Inserir;

                // When the view model carries the rule entity itself, the link is set through the
                // navigation, so an unsaved rule and this link are stored in the same SaveChanges.
                // Otherwise only the rule key is copied.
                if (mvRegrasAtribuicaoTabelasPrecoAtividadeFiscal.TAB_RegrasAtribuicaoTabelasPreco != null)
                    taAtv.TAB_RegrasAtribuicaoTabelasPreco = mvRegrasAtribuicaoTabelasPrecoAtividadeFiscal.TAB_RegrasAtribuicaoTabelasPreco;
                else
                    taAtv.CodRegrasAtribuicaoTabelasPreco = mvRegrasAtribuicaoTabelasPrecoAtividadeFiscal.CodRegrasAtribuicaoTabelasPreco;

                taAtv.CodClientesAtividadeFiscal = mvRegrasAtribuicaoTabelasPrecoAtividadeFiscal.CodClientesAtividadeFiscal;

                // Validation runs before Add, so a rejected link never enters the context.
                taAtv.Validar(tipoDeValidacao, _db);

                _db.TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal.Add(taAtv);

                if (persisteEntidade)
                    _db.SaveChanges();

                return taAtv;

            }
            catch (RegraDeNegocioException ex)
            {
                // Rethrows with the same message and the original as inner exception; other
                // exception types pass through untouched.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

    }
}
