/*
 * Creates or updates a Fusion routine from an MV_RotinasAutomaticasFusion and, when asked to
 * persist, saves it and keeps its Hangfire job in step. A Cod above zero updates an existing row;
 * otherwise a new row is added. After saving, the job is removed if the cron expression changed
 * and is then created or updated. If UsuarioHangfire reports no user, a warning is raised even
 * though the data was saved. Every exception leaves the method as a RegraDeNegocioException.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Fusion.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Fusion
{
    public class GravarRotinasAutomaticasFusion
    {
        private DataBaseEntities _db;

        // CONSTRUTORES
        public GravarRotinasAutomaticasFusion(DataBaseEntities db = null)
        {
            if (db != null) this._db = db;
            else this._db = new DataBaseEntities();
        }

        // METODOS ABERTOS
        public TAB_RotinasAutomaticasFusion Gravar(MV_RotinasAutomaticasFusion mvRotinasAutomaticasFusion, bool persisteEntidade)
        {
            TAB_RotinasAutomaticasFusion rotinasAutomaticasFusion;

            TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Criacao;
            String expressaoCronPropria = String.Empty;

            try
            {
                // A Cod of zero or below means creation; a positive Cod must already exist or the
                // update is refused.
                if (mvRotinasAutomaticasFusion.Cod > 0)
                {
                    rotinasAutomaticasFusion = this._db.TAB_RotinasAutomaticasFusion.Find(mvRotinasAutomaticasFusion.Cod);

                    if (rotinasAutomaticasFusion == null)
                        throw new RegraDeNegocioException("Configuração de integração Fusion não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    tipoDeValidacao = TipoDeValidacao.Atualizacao;
                    // The stored cron expression is kept before it is overwritten so that, after
                    // saving, the code can tell whether the schedule changed. For a new record it
                    // stays empty, so the comparison differs unless the new expression is also
                    // empty.
                    expressaoCronPropria = rotinasAutomaticasFusion.ExpressaoCrontab;
                }
                else
                {
                    rotinasAutomaticasFusion = new TAB_RotinasAutomaticasFusion();
                }

                rotinasAutomaticasFusion.Login = mvRotinasAutomaticasFusion.Login;
                rotinasAutomaticasFusion.Senha = mvRotinasAutomaticasFusion.Senha;
                rotinasAutomaticasFusion.CodEmpresas = mvRotinasAutomaticasFusion.CodEmpresas;
                rotinasAutomaticasFusion.CodExpedicaoStatus = mvRotinasAutomaticasFusion.CodExpedicaoStatus;
                rotinasAutomaticasFusion.ExpressaoCrontab = mvRotinasAutomaticasFusion.ExpressaoCrontab;
                rotinasAutomaticasFusion.TipoAmbiente = mvRotinasAutomaticasFusion.TipoAmbiente;

                // Validation runs after the fields are copied, so it checks the new values; if it
                // throws, nothing has been saved.
                rotinasAutomaticasFusion.Validar(tipoDeValidacao, this._db);

                if (tipoDeValidacao == TipoDeValidacao.Atualizacao)
                    this._db.Entry(rotinasAutomaticasFusion).State = EntityState.Modified;
                else
                    this._db.TAB_RotinasAutomaticasFusion.Add(rotinasAutomaticasFusion);

                // With persisteEntidade false, the entity is only marked or added in the context;
                // nothing is saved and no Hangfire job is touched until someone calls SaveChanges
                // on that shared context.
                if (persisteEntidade)
                {
                    this._db.SaveChanges();

                    if (new UsuarioHangfire(_db).VerificaUsuarioExiste())
                    {
                        // The old job is removed only when the schedule text changed; an identical
                        // expression skips removal and goes straight to create/update.
                        if (!String.Equals(rotinasAutomaticasFusion.ExpressaoCrontab, expressaoCronPropria))
                            new Jobs(_db).RemoveJobFusion(rotinasAutomaticasFusion.Cod);

                        try
                        {
                            new Jobs(_db).CreateUpdateJobFusion(rotinasAutomaticasFusion.Cod);
                        }
                        catch (RegraDeNegocioException ex)
                        {
                            // The record is already saved at this point, so a job failure from
                            // CreateUpdateJobFusion is reported as a warning and the save is not
                            // undone.
                            throw new RegraDeNegocioException("Configuração de integração Fusion gravado/atualizado com sucesso, porém houve falha ao gravar/atualizar a tarefa do Hangfire. " + ex.Message).asWarning();
                        }
                    }
                    else
                    {
                        // Without a Hangfire user, the record stays saved and the caller gets a
                        // warning asking for an IIS restart.
                        throw new RegraDeNegocioException("Configuração de integração Fusion gravada/atualizada com sucesso, porém houve falha ao gravar/atualizar a tarefa do Hangfire! Para que a aplicação do Hangfire funcione corretamente é necessário reiniciar o IIS!").asWarning();
                    }
                }

                return rotinasAutomaticasFusion;
            }
            catch (RegraDeNegocioException ex)
            {
                // Both handlers rethrow a new RegraDeNegocioException with the original exception
                // as the inner one, so callers only need to catch that type.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
