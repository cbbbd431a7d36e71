/*
 * Creates or updates a card-reconciler routine record from its input model and, when asked to
 * persist, keeps its Hangfire job in step with the saved schedule. Gravar uses Cod to choose
 * between insert and update, copies every field and runs the record's own validation. It then
 * either stages the change in the context or saves it and creates or refreshes the job. If a save
 * succeeds but the job step fails, the error surfaces as a warning business-rule exception, since
 * the record is already committed by then.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.ConciliadorasCartoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.ConciliadorasCartoes
{
    public sealed class GravarRotinasAutomaticasConciliadorasCartoes
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Passing a context lets this save join a caller's unit of work. With persisteEntidade
        /// false, the caller must call SaveChanges itself.
        /// </summary>
        public GravarRotinasAutomaticasConciliadorasCartoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_RotinasAutomaticasConciliadoraCartoes Gravar(RotinasAutomaticasConciliadoraCartoes rotinasConciliadora, bool persisteEntidade)
        {
            try
            {
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.INCLUSAO;
                TAB_RotinasAutomaticasConciliadoraCartoes rotina;
                string expressaoCras = string.Empty;

                // A positive Cod means an update of an existing row; zero or negative means a new
                // row.
                if (rotinasConciliadora.Cod > 0)
                {
                    tipoDeValidacao = TipoDeValidacao.ALTERACAO;
                    rotina = _db.TAB_RotinasAutomaticasConciliadoraCartoes.Find(rotinasConciliadora.Cod);

                    if (rotina == null)
                        throw new RegraDeNegocioException("Rotina não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    // Keeps the stored schedule so the job is dropped only when the schedule
                    // changes. For a new row it stays empty.
                    expressaoCras = rotina.ExpressaoCrontab;
                }
                else
                    rotina = new TAB_RotinasAutomaticasConciliadoraCartoes();

                // The tracked entity is changed in memory here, before validation. If Validar
                // throws on an update, a shared context still holds the new values.
                rotina.Descricao = rotinasConciliadora.Descricao;
                rotina.ExpressaoCrontab = rotinasConciliadora.ExpressaoCrontab;
                rotina.EmailFalha = rotinasConciliadora.EmailFalha;
                rotina.EnviarEmailFalha = rotinasConciliadora.EnviarEmailFalha;
                rotina.EnviarMensagemFalha = rotinasConciliadora.EnviarMensagemFalha;
                rotina.NaoEnviarAvisoFalha = rotinasConciliadora.NaoEnviarAvisoFalha;
                rotina.CodUsuariosMensagemFalha = rotinasConciliadora.CodUsuariosMensagemFalha;
                rotina.ConciliadoraCartao = rotinasConciliadora.ConciliadoraCartao;
                rotina.ChaveAcesso = rotinasConciliadora.ChaveAcesso;
                rotina.ChaveSecreta = rotinasConciliadora.ChaveSecreta;
                rotina.CodigoIndentificador = rotinasConciliadora.CodigoIdentificador;
                rotina.CodEmpresas = String.Join(",", rotinasConciliadora.CodEmpresas);
                rotina.CodBandeirasCartao = String.Join(",", rotinasConciliadora.CodBandeirasCartao);
                rotina.DataBase = rotinasConciliadora.DataBase;
                rotina.BaixarTitulosAutomaticamente = rotinasConciliadora.BaixarTitulosAutomaticamente;
                rotina.Origem = rotinasConciliadora.Origem;

                // Runs before the new entity is added, so a failed validation never stages an
                // insert.
                rotina.Validar(tipoDeValidacao, _db);

                // Marks every property as modified so the UPDATE writes all columns.
                if (rotinasConciliadora.Cod > 0)
                    _db.Entry(rotina).State = EntityState.Modified; 
                else
                    _db.TAB_RotinasAutomaticasConciliadoraCartoes.Add(rotina);

                if (persisteEntidade)
                {
                    _db.SaveChanges();

                    if (new UsuarioHangfire(_db).VerificaUsuarioExiste())
                    {
                        // Stored "0 3 * * *" and new "0 5 * * *" differ, so the old job is removed
                        // before being recreated. A new routine with a non-empty schedule also
                        // takes this branch.
                        if (!String.Equals(rotina.ExpressaoCrontab, expressaoCras))
                            new Jobs(_db).RemoveJobRotinaConciliadoraCartoes(rotina.Cod);

                        try
                        {
                            new Jobs(_db).CreateUpdateJobRotinaConciliadoraCartoes(rotina.Cod);
                        }
                        catch (RegraDeNegocioException exNegocio)
                        {
                            throw new RegraDeNegocioException("Configuração da rotina conciliadora de cartões gravado/atualizado com sucesso, porém houve falha ao gravar/atualizar a tarefa do hangfire. " + exNegocio.Message).asWarning();
                        }
                    }
                    else
                        throw new RegraDeNegocioException("Configuração de rotina conciliadora de cartões gravada/atualizada com sucesso, porém houve falha ao gravar/atualizar a tarefa do hangfire! Para que a aplicação do Hangfire funcione corretamente é necessário reiniciar o IIS!").asWarning();
                }

                return rotina;
            }
            catch (RegraDeNegocioException exNegocio)
            {
                // Any business-rule error, including the two warnings above, is rethrown as a new
                // exception with the original as inner. Other exception types pass through.
                throw new RegraDeNegocioException(exNegocio.Message, exNegocio);
            }
        }
    }
}
