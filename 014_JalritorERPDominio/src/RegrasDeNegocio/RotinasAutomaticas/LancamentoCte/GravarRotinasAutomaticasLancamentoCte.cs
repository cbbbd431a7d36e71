/*
 * Creates or updates an automatic CTE posting routine from an MV_LancamentoCte and keeps its
 * Hangfire job in step with the saved row. Gravar loads or builds the
 * TAB_RotinasAutomaticasLancamentoCte, copies every field across, validates it against the shared
 * context, and queues it as modified or added. Hangfire is touched only after a save, and the save
 * happens only when persisteEntidade is true. A caller passing false must call SaveChanges itself
 * and gets no job created or updated.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.LancamentoCte.Entidade;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.LancamentoCte
{
    public class GravarRotinasAutomaticasLancamentoCte
    {
        private readonly DataBaseEntities _db;

        public GravarRotinasAutomaticasLancamentoCte(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public TAB_RotinasAutomaticasLancamentoCte Gravar(MV_LancamentoCte mvLancamentoCte, bool persisteEntidade)
        {
            TAB_RotinasAutomaticasLancamentoCte lancamentoCte;
            TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Criar;
            // Stays empty on create, so any new expression other than an empty string counts as
            // changed in the comparison below.
            string antigaExpressaoCrontab = string.Empty;           

            // Cod above zero means update; zero or negative means a new row.
            if (mvLancamentoCte.Cod > 0)
            {
                tipoDeValidacao = TipoDeValidacao.Alterar;
                lancamentoCte = _db.TAB_RotinasAutomaticasLancamentoCte.Find(mvLancamentoCte.Cod);
                if (lancamentoCte == null)
                    throw new RegraDeNegocioException("Lançamento CTE não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                //Guarda a expressao antiga pata verificar depois se houve mudança na mesma, somente executada em caso de update.
                antigaExpressaoCrontab = lancamentoCte.ExpressaoCrontab;
            }
            else
            {
                lancamentoCte = new TAB_RotinasAutomaticasLancamentoCte();
            }
            
            lancamentoCte.CodFuncionario = mvLancamentoCte.CodFuncionario;
            lancamentoCte.CodNaturezaOperacao = mvLancamentoCte.CodNaturezaOperacao;
            lancamentoCte.CodPlanoContas = mvLancamentoCte.CodPlanoContas;
            lancamentoCte.DiasVencimento = mvLancamentoCte.DiasVencimento;
            lancamentoCte.ExpressaoCrontab = mvLancamentoCte.ExpressaoCrontab;
            lancamentoCte.FormaRateioCTE = mvLancamentoCte.FormaRateioCTE;

            // Validation runs after all fields are copied, so its rules see the new values.
            lancamentoCte.Validar(tipoDeValidacao, _db);

            if (mvLancamentoCte.Cod > 0)
            {
                _db.Entry(lancamentoCte).State = EntityState.Modified;
            }
            else
            {
                _db.TAB_RotinasAutomaticasLancamentoCte.Add(lancamentoCte);
            }

            if (persisteEntidade)
            {
                // The row is committed here, so every exception thrown below reaches the caller
                // after the configuration is already saved; these exceptions are raised as
                // warnings.
                _db.SaveChanges();
                
                //Antes de buildar o hangfire, verifica se o usuário do SQL foi criado, se não houver o mesmo a aplicação quebra!
                var usuarioHangfire = new UsuarioHangfire(_db);

                if (usuarioHangfire.VerificaUsuarioExiste())
                {
                    //Se a expressao nao for igual a antiga (somente em caso de update) remove o job para posteriormente criar um novo.
                    if (!string.Equals(lancamentoCte.ExpressaoCrontab, antigaExpressaoCrontab))
                        new Jobs(_db).RemoveJobLancamentoCte(lancamentoCte.Cod);

                    // Example: an update that keeps "0 8 * * *" skips the removal and only runs
                    // CreateUpdateJobLancamentoCte, while changing the expression removes the old
                    // job first.
                    try
                    {
                        new Jobs(_db).CreateUpdateJobLancamentoCte(lancamentoCte.Cod);
                    }
                    catch (RegraDeNegocioException e)
                    {
                        // Only RegraDeNegocioException is rewrapped with the success prefix; other
                        // exception types from job creation propagate unchanged.
                        throw new RegraDeNegocioException("Configuração de Lançamento CTE gravada/atualizada com sucesso, porém houve falha ao gravar/atualizar a tarefa do hangfire. " + e.Message).asWarning();
                    }
                }
                else
                {
                    throw new RegraDeNegocioException("Configuração de Lançamento CTE gravada/atualizada com sucesso, porém houve falha ao gravar/atualizar a tarefa do hangfire! Para que a aplicação do Hangfire funcione corretamente é necessário reiniciar o IIS!").asWarning();
                }
            }

            // Returned whether or not it was saved; with persisteEntidade false it is only tracked
            // by _db.
            return lancamentoCte;
        }
    }
}
