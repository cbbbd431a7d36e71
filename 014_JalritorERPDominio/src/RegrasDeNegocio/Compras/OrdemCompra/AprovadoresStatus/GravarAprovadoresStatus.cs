/*
 * Creates or updates approver-status rows from the view model, and records an approver's decision.
 * Gravar chooses insert or edit by Cod, copies the fields, validates and stages the change in the
 * context, and saves only when asked. AtualizarStatusAprovador writes the status, reason and date
 * and always saves. Both load rows through PesquisarAprovadoresStatus on the same context, so the
 * loaded entity is tracked by it.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.AprovadoresStatus.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.AprovadoresStatus
{
    public class GravarAprovadoresStatus
    {
        private DataBaseEntities _db;

        public GravarAprovadoresStatus(DataBaseEntities db = null)
        {
            if (db == null) _db = new DataBaseEntities();
            else _db = db;
        }

        public TAB_OrdemCompraAprovadoresStatus Gravar(MV_AprovadoresStatus mvAprovadoresLiberacoes,
            bool persisteEntidade = false)
        {
            try
            {
                TAB_OrdemCompraAprovadoresStatus alcada;
                TipoDeValidacao tipo = TipoDeValidacao.Cadastrar;

                // Cod above zero means edit: the row is loaded (Pesquisar throws when it is
                // absent) and validation runs as Editar. Zero or a negative value creates a new
                // entity.
                if (mvAprovadoresLiberacoes.Cod > 0)
                {
                    alcada = new PesquisarAprovadoresStatus(_db).Pesquisar(mvAprovadoresLiberacoes.Cod);
                    tipo = TipoDeValidacao.Editar;
                }
                else
                {
                    alcada = new TAB_OrdemCompraAprovadoresStatus();
                }

                alcada.CodOrdemCompras = mvAprovadoresLiberacoes.CodOrdemCompras;
                alcada.CodGruposAprovacoesFaixasValoresAprovadores = mvAprovadoresLiberacoes.CodGruposAprovacoesFaixasValoresAprovadores;
                alcada.StatusLiberacao = mvAprovadoresLiberacoes.StatusLiberacao;
                alcada.Motivo = mvAprovadoresLiberacoes.Motivo;
                alcada.Ativo = mvAprovadoresLiberacoes.Ativo;

                alcada.Validar(tipo, _db);

                // Edits mark the whole entity Modified, so every column is written; new rows are
                // added to the set.
                if (tipo == TipoDeValidacao.Editar) _db.Entry(alcada).State = System.Data.Entity.EntityState.Modified;
                else _db.TAB_OrdemCompraAprovadoresStatus.Add(alcada);

                if (persisteEntidade) _db.SaveChanges();

                return alcada;
            }
            catch (RegraDeNegocioException e)
            {
                // Business-rule failures are rethrown as a new exception with the same message and
                // the original as inner exception; other exception types pass through unchanged.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }

        public void AtualizarStatusAprovador(MV_AprovadoresStatus mvAprovadoresLiberacoes)
        {
            var aprovadorAprovacoesStatus = new PesquisarAprovadoresStatus(_db).Pesquisar(mvAprovadoresLiberacoes.Cod);
            
            if(aprovadorAprovacoesStatus == null)
                throw new RegraDeNegocioException("Aprovador de autorização não encontrado para realizar atualização de status.");

            aprovadorAprovacoesStatus.StatusLiberacao = mvAprovadoresLiberacoes.StatusLiberacao;
            aprovadorAprovacoesStatus.Motivo = mvAprovadoresLiberacoes.Motivo;
            aprovadorAprovacoesStatus.DataAprovacao = mvAprovadoresLiberacoes.DataAprovacao;

            // This runs after Motivo is copied above, so an approval always ends with a null
            // Motivo whatever the caller sent.
            if (mvAprovadoresLiberacoes.StatusLiberacao == OrdemCompraLiberacaoStatus.Aprovado)
                aprovadorAprovacoesStatus.Motivo = null;

            // Flags exactly these three columns as modified, so the UPDATE includes them even when
            // a value did not change.
            _db.Entry(aprovadorAprovacoesStatus).Property(x => x.StatusLiberacao).IsModified = true;
            _db.Entry(aprovadorAprovacoesStatus).Property(x => x.Motivo).IsModified = true;
            _db.Entry(aprovadorAprovacoesStatus).Property(x => x.DataAprovacao).IsModified = true;

            // SaveChanges also commits any other change pending in a shared context.
            _db.SaveChanges();
        }

    }
}
