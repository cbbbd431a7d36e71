/*
 * Inserts or updates an occurrence record from the view model and returns the entity. The Editar
 * flag picks the path. All editable fields are copied onto the entity, its Validar check runs, and
 * the entity is then added or marked modified. SaveChanges runs only when asked, so callers can
 * batch this with other work in the same context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosOcorrencias.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosOcorrencias
{
    public class GravarFinanceiroOcorrencias
    {
        private DataBaseEntities db;
        public GravarFinanceiroOcorrencias(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }
        public TAB_FinanceiroOcorrencias Gravar(MV_FinanceiroOcorrencias ocorrencia, bool persisteEntidade)
        {
            try
            {
                Repositorio.ModelERP.TAB_FinanceiroOcorrencias financeiroOcorrencias = new Repositorio.ModelERP.TAB_FinanceiroOcorrencias();
                TipoDeValidacao tipoValidacao = TipoDeValidacao.Incluir;
                // With Editar false, the model's Cod is ignored and a fresh entity is built. With
                // Editar true, a Cod that matches no record is reported as a business-rule error.
                if (ocorrencia.Editar)
                {
                    tipoValidacao = TipoDeValidacao.Editar;
                    financeiroOcorrencias = db.TAB_FinanceiroOcorrencias.Find(ocorrencia.Cod);
                    if (financeiroOcorrencias == null)
                        throw new RegraDeNegocioException("Ocorrência não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                }
                financeiroOcorrencias.CodBancos = ocorrencia.CodBancos;
                financeiroOcorrencias.CodFinanceiroTitulos = ocorrencia.CodFinanceiroTitulos;
                financeiroOcorrencias.CodigoBarras = ocorrencia.CodigoBarras;
                financeiroOcorrencias.NossoNumero = ocorrencia.NossoNumero;
                financeiroOcorrencias.Ocorrencia = ocorrencia.Ocorrencia;
                financeiroOcorrencias.Data = ocorrencia.Data;
                financeiroOcorrencias.Validar(tipoValidacao, db);
                if (tipoValidacao == TipoDeValidacao.Editar)
                {
                    db.Entry(financeiroOcorrencias).State = System.Data.Entity.EntityState.Modified;
                }
                else
                {
                    db.TAB_FinanceiroOcorrencias.Add(financeiroOcorrencias);
                }
                // The returned entity is the one queued in the context, whether or not it has been
                // saved yet.
                if(persisteEntidade)
                    db.SaveChanges();
                return financeiroOcorrencias;
            }
            catch (RegraDeNegocioException e)
            {
                // Only business-rule exceptions are rewrapped here, keeping the message and the
                // original as the inner exception. Other exceptions propagate unchanged.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
