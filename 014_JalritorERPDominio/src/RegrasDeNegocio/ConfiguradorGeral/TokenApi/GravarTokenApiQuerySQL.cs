/*
 * Inserts or updates a token SQL query row from a TokenApiQuerySQL. A positive Cod loads the
 * existing row, otherwise a new entity is started. The five data fields are then copied,
 * validation runs for the chosen operation, and the entity is marked modified or added.
 * SaveChanges runs only when the caller asks.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data.Entity;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.TokenApi.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.TokenApi
{
    public class GravarTokenApiQuerySQL
    {
        DataBaseEntities _db;

        /// <summary>
        /// Construtor da classe.
        /// </summary>
        /// <param name="db">Contexto de entities.</param>
        public GravarTokenApiQuerySQL(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        public TAB_TokenAPIQuerySQL Gravar(TokenApiQuerySQL tokenApiQuerySQL, bool PersisteEntidade)
        {
            try
            {
                Util.TipoDeValidacao tipoValidacao = Util.TipoDeValidacao.Insert;
                TAB_TokenAPIQuerySQL model = new TAB_TokenAPIQuerySQL();

                //Edição
                if (tokenApiQuerySQL.Cod > 0)
                {
                    // Cod 0 or negative is treated as insert; for example Cod 5 loads row 5 and
                    // fails if it no longer exists.
                    model = _db.TAB_TokenAPIQuerySQL.Find(tokenApiQuerySQL.Cod);
                    if (model == null)
                        throw new RegraDeNegocioException("Query SQL não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    tipoValidacao = Util.TipoDeValidacao.Update;
                }

                // CodTokenAPI is copied on updates too, so an edit can reassign the query to
                // another token.
                model.CodTokenAPI = tokenApiQuerySQL.CodTokenApi;
                model.Descricao = tokenApiQuerySQL.Descricao;
                model.QuerySQL = tokenApiQuerySQL.QuerySQL;
                model.Tipo = tokenApiQuerySQL.Tipo;
                model.TipoRetorno = tokenApiQuerySQL.TipoRetorno;

                model.Validar(tipoValidacao, _db);

                // The branch reads tipoValidacao, which is Update only when an existing row was
                // found.
                if (tipoValidacao == Util.TipoDeValidacao.Update)
                    _db.Entry(model).State = EntityState.Modified;
                else
                    _db.TAB_TokenAPIQuerySQL.Add(model);

                if (PersisteEntidade)
                    _db.SaveChanges();

                return model;
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business-rule exceptions are wrapped, keeping their message; others
                // propagate unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
