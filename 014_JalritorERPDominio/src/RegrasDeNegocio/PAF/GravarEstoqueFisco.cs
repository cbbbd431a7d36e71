/*
 * Inserts or updates a stock-to-tax-authority row from an MV_EstoqueFisco view model. With editar
 * false it builds a new entity and adds it. With editar true it loads the row by est.Cod and
 * throws if the row is absent. In both cases every field except Cod is copied and the entity is
 * validated for the matching operation. SaveChanges runs only when persisteEntidade is true, and
 * the tracked entity is returned to the caller either way.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.BlocoX.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelPAF;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.PAF
{
    public class GravarEstoqueFisco
    {
        private DataBaseEntities db;

        public GravarEstoqueFisco(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        public paf_TAB_EstoqueFisco Gravar(MV_EstoqueFisco est, bool persisteEntidade, bool editar)
        {
            try
            {
                // Cod is never copied from est: on insert the new entity keeps its default key,
                // and on edit the loaded row keeps its own.
                paf_TAB_EstoqueFisco estoqueFisco = new paf_TAB_EstoqueFisco();
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Inserir;

                if (editar)
                {
                    estoqueFisco = db.paf_TAB_EstoqueFisco.Find(est.Cod);
                    if (estoqueFisco == null)
                        throw new RegraDeNegocioException("O Estoque Fisco não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    tipoDeValidacao = TipoDeValidacao.Alterar;
                }

                estoqueFisco.CodEmpresas = est.CodEmpresas;
                estoqueFisco.DataReferencia = est.DataReferencia;
                estoqueFisco.DataEnvioFisco = est.DataEnvioFisco;
                estoqueFisco.NomeArquivoEstoque = est.NomeArquivoEstoque;
                estoqueFisco.NumeroRecibo = est.NumeroRecibo;
                estoqueFisco.StatusEnvio = est.StatusEnvio;
                estoqueFisco.ArquivoBlocoXEstoque = est.ArquivoBlocoXEstoque;
                estoqueFisco.MensagemRetorno = est.MensagemRetorno;

                // Validation runs after the copy but before Add, so on insert a rule failure
                // leaves nothing added to the context.
                estoqueFisco.Validar(tipoDeValidacao, db);

                if (editar)
                    db.Entry(estoqueFisco).State = EntityState.Modified;
                else
                    db.paf_TAB_EstoqueFisco.Add(estoqueFisco);

                if (persisteEntidade)
                    db.SaveChanges();

                return estoqueFisco;
            }
            catch (RegraDeNegocioException ex)
            {
                // Rethrows a business-rule error wrapped with the same message, keeping the
                // original as the inner exception; other exception types are not caught.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
