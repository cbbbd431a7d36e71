/*
 * Saves a process expense from `MV_ComexProcessosFinanceiroDespesas` into
 * `TAB_ComexProcessosFinanceiroDespesas`. `Gravar` loads the existing row by `Cod` when `Editar`
 * is set, or otherwise starts a new row. It then copies every field across and runs the entity's
 * validation for the matching operation. Finally it marks the row Modified or adds it. Saving is
 * optional, so several writes on a context passed in by the caller can share one `SaveChanges`.
 */
using System.Data.Entity;
using System.Data.Entity.Core;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.FinanceiroDespesas.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.FinanceiroDespesas
{
    public class GravarFinanceiroDespesas
    {
        private DataBaseEntities db;

        public GravarFinanceiroDespesas(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }


        public TAB_ComexProcessosFinanceiroDespesas Gravar(MV_ComexProcessosFinanceiroDespesas mvComexProcessosFinanceiroDespesas, bool persisteEntidade = true)
        {
            try
            {
                TAB_ComexProcessosFinanceiroDespesas tabComexProcessosFinanceiroDespesas = new TAB_ComexProcessosFinanceiroDespesas();
                // The operation starts as an insert. The `Editar` branch switches it to `Alterar`,
                // so the validation mode follows the same flag that later picks Add or Modified.
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Incluir;

                if (mvComexProcessosFinanceiroDespesas.Editar)
                {
                    // `Find` checks the context's tracked entities first and then the database. A
                    // missing `Cod` throws before any field is overwritten.
                    tabComexProcessosFinanceiroDespesas = db.TAB_ComexProcessosFinanceiroDespesas.Find(mvComexProcessosFinanceiroDespesas.Cod);

                    if (tabComexProcessosFinanceiroDespesas == null)
                        throw new RegraDeNegocioException("Despesa não encontrada, não foi possível realizar a atualização.");

                    tipoDeValidacao = TipoDeValidacao.Alterar;
                }

                tabComexProcessosFinanceiroDespesas.CodComexProcessos = mvComexProcessosFinanceiroDespesas.CodComexProcessos;
                tabComexProcessosFinanceiroDespesas.CodComexDespesas = mvComexProcessosFinanceiroDespesas.CodComexDespesas;
                tabComexProcessosFinanceiroDespesas.Data = mvComexProcessosFinanceiroDespesas.Data;
                // `DataInclusao` is copied from the input on edits too, so an update must resend
                // the original inclusion date or that date will be replaced.
                tabComexProcessosFinanceiroDespesas.DataInclusao = mvComexProcessosFinanceiroDespesas.DataInclusao;
                tabComexProcessosFinanceiroDespesas.DescricaoArquivoImportado = mvComexProcessosFinanceiroDespesas.DescricaoArquivoImportado;
                tabComexProcessosFinanceiroDespesas.Valor = mvComexProcessosFinanceiroDespesas.Valor;
                tabComexProcessosFinanceiroDespesas.Observacoes = mvComexProcessosFinanceiroDespesas.Observacoes;
                tabComexProcessosFinanceiroDespesas.CodUsuarios = mvComexProcessosFinanceiroDespesas.CodUsuarios;

                tabComexProcessosFinanceiroDespesas.Validar(tipoDeValidacao, db);

                if (mvComexProcessosFinanceiroDespesas.Editar)
                    db.Entry(tabComexProcessosFinanceiroDespesas).State = System.Data.Entity.EntityState.Modified;
                else
                    db.TAB_ComexProcessosFinanceiroDespesas.Add(tabComexProcessosFinanceiroDespesas);

                if (persisteEntidade)
                    db.SaveChanges();

                return tabComexProcessosFinanceiroDespesas;
            }
            catch (RegraDeNegocioException e)
            {
                // Business errors are rethrown as a new `RegraDeNegocioException` with the same
                // message and the original as the inner exception. Other exceptions propagate
                // unchanged.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
