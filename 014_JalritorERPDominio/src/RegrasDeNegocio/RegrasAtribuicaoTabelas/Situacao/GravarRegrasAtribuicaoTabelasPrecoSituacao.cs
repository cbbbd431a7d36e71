/*
 * Creates a new link between a price-table assignment rule and a client situation from the input
 * model. The rule is set either as an entity or as a key, the situation key is copied, and the
 * link is validated for saving. It is then added to the context and saved if requested. The entity
 * is returned for further use in the same context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.CategoriaCliente.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Situacao.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Situacao
{
    public class GravarRegrasAtribuicaoTabelasPrecoSituacao
    {
        private DataBaseEntities _db;

        public GravarRegrasAtribuicaoTabelasPrecoSituacao(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Each call adds a new row. The model's Cod and Descricao are not used, and
        /// persisteEntidade false leaves the insert pending.
        /// </summary>
        public TAB_RegrasAtribuicaoTabelasPrecoSituacao Gravar(MV_RegrasAtribuicaoTabelasPrecoSituacao mvRegrasAtribuicaoTabelasPrecoSituacao, bool persisteEntidade)
        {
            try
            {
                TAB_RegrasAtribuicaoTabelasPrecoSituacao regrasAtribuicaoTabelasPrecoSituacao = new TAB_RegrasAtribuicaoTabelasPrecoSituacao();
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Salvar;

                // Setting the entity lets a rule that is still unsaved in the same context be
                // linked. Otherwise only the key supplied by the model is stored.
                if (mvRegrasAtribuicaoTabelasPrecoSituacao.TAB_RegrasAtribuicaoTabelasPreco != null)
                    regrasAtribuicaoTabelasPrecoSituacao.TAB_RegrasAtribuicaoTabelasPreco = mvRegrasAtribuicaoTabelasPrecoSituacao.TAB_RegrasAtribuicaoTabelasPreco;
                else
                    regrasAtribuicaoTabelasPrecoSituacao.CodRegrasAtribuicaoTabelasPreco = mvRegrasAtribuicaoTabelasPrecoSituacao.CodRegrasAtribuicaoTabelasPreco;

                regrasAtribuicaoTabelasPrecoSituacao.CodClientesSituacao = mvRegrasAtribuicaoTabelasPrecoSituacao.CodClientesSituacao;

                // Validation comes before Add, so an invalid link never enters the context.
                regrasAtribuicaoTabelasPrecoSituacao.Validar(tipoDeValidacao, _db);

                _db.TAB_RegrasAtribuicaoTabelasPrecoSituacao.Add(regrasAtribuicaoTabelasPrecoSituacao);

                if (persisteEntidade)
                    _db.SaveChanges();

                return regrasAtribuicaoTabelasPrecoSituacao;
            }
            catch (RegraDeNegocioException ex)
            {
                // The business-rule error is rethrown as a new one with the same message and the
                // caught one as inner exception. Other exception types are not caught.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
