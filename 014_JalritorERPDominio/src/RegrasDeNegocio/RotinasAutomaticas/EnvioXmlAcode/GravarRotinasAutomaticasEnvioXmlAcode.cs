/*
 * Creates or updates an XML-sending routine from its input model and, when asked to persist, keeps
 * its Hangfire job aligned with the saved schedule. Cod selects insert or update, fields are
 * copied onto the record, and the record validates itself. The change is then staged or saved.
 * After a save, the job is removed if the schedule changed, and then it is created or refreshed.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioXmlAcode.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioXmlAcode
{
    public sealed class GravarRotinasAutomaticasEnvioXmlAcode
    {
        private DataBaseEntities _db;

        public GravarRotinasAutomaticasEnvioXmlAcode(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_RotinasAutomaticasEnvioXmlAcode Gravar(MV_RotinasAutomaticasEnvioXmlAcode rotinasEnvioXml, bool persisteEntidade)
        {
            try
            {
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.INCLUSAO;
                TAB_RotinasAutomaticasEnvioXmlAcode rotina;
                string expressaoCras = string.Empty;

                // A Cod above zero means update and requires the row to exist; otherwise a fresh
                // entity is built.
                if (rotinasEnvioXml.Cod > 0)
                {
                    tipoDeValidacao = TipoDeValidacao.ALTERACAO;
                    rotina = _db.TAB_RotinasAutomaticasEnvioXmlAcode.Find(rotinasEnvioXml.Cod);

                    if (rotina == null)
                        throw new RegraDeNegocioException("Rotina não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    // Previous schedule, kept to detect a change later. It is empty for a new
                    // routine, so any new schedule counts as changed.
                    expressaoCras = rotina.ExpressaoCrontab;
                }
                else
                    rotina = new TAB_RotinasAutomaticasEnvioXmlAcode();

                rotina.Descricao = rotinasEnvioXml.Descricao;
                rotina.ExpressaoCrontab = rotinasEnvioXml.ExpressaoCrontab;
                rotina.EmailFalha = rotinasEnvioXml.EmailFalha;
                rotina.EnviarEmailFalha = rotinasEnvioXml.EnviarEmailFalha;
                rotina.EnviarMensagemFalha = rotinasEnvioXml.EnviarMensagemFalha;
                rotina.NaoEnviarAvisoFalha = rotinasEnvioXml.NaoEnviarAvisoFalha;
                rotina.CodUsuariosMensagemFalha = rotinasEnvioXml.CodUsuariosMensagemFalha;
                rotina.Login = rotinasEnvioXml.Login;
                rotina.Senha = rotinasEnvioXml.Senha;
                // Lists become comma-joined strings, so [3, 8] gives "3,8". A null list makes
                // String.Join throw before validation.
                rotina.CodEmpresas = String.Join(",", rotinasEnvioXml.CodEmpresas);
                rotina.CodNaturezaOperacao = String.Join(",", rotinasEnvioXml.CodNaturezaOperacao);
                rotina.CodClientes = String.Join(",", rotinasEnvioXml.CodClientes);
                // The input's DataBase value goes into the DataBaseEnvio column.
                rotina.DataBaseEnvio = rotinasEnvioXml.DataBase;

                // Validation runs before Add, so a rejected new routine is never staged. An
                // existing one is already changed in the tracked entity.
                rotina.Validar(tipoDeValidacao, _db);

                if (rotinasEnvioXml.Cod > 0)
                    _db.Entry(rotina).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_RotinasAutomaticasEnvioXmlAcode.Add(rotina);

                // With persisteEntidade false, nothing is saved and no job is touched; the
                // caller's SaveChanges must follow.
                if (persisteEntidade)
                {
                    _db.SaveChanges();

                    // From here on the record is committed, so failures are reported as warnings,
                    // not as a failed save.
                    if (new UsuarioHangfire(_db).VerificaUsuarioExiste())
                    {
                        if (!String.Equals(rotina.ExpressaoCrontab, expressaoCras))
                            new Jobs(_db).RemoveJobRotinaEnvioXmlAcode(rotina.Cod);

                        try
                        {
                            new Jobs(_db).CreateUpdateJobRotinaEnvioXmlAcode(rotina.Cod);
                        }
                        catch (RegraDeNegocioException exNegocio)
                        {
                            throw new RegraDeNegocioException("Configuração da rotina envio de xml acode gravado/atualizado com sucesso, porém houve falha ao gravar/atualizar a tarefa do hangfire. " + exNegocio.Message).asWarning();
                        }
                    }
                    else
                        throw new RegraDeNegocioException("Configuração de rotina envio de xml acode gravada/atualizada com sucesso, porém houve falha ao gravar/atualizar a tarefa do hangfire! Para que a aplicação do Hangfire funcione corretamente é necessário reiniciar o IIS!").asWarning();
                }

                return rotina;
            }
            catch (RegraDeNegocioException exNegocio)
            {
                // Business-rule errors, warnings included, are rethrown with the original as inner
                // exception. Other exceptions are not caught.
                throw new RegraDeNegocioException(exNegocio.Message, exNegocio);
            }
        }
    }
}
