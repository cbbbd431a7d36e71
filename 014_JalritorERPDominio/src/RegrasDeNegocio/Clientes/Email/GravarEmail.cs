/*
 * Inserts or updates client e-mail rows from MV_Email objects and keeps the client's Email field
 * equal to the ';'-joined list of its general e-mails. Gravar copies the fields onto a new or
 * found row, validates it and registers it with the context. Then, unless called by an importer,
 * it rebuilds the client's list from stored general e-mails plus general ones added but not yet
 * saved in the same context. Saving is optional, so a caller sharing the context can batch several
 * calls and save once.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Email.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Email
{
    public class GravarEmail
    {
        private DataBaseEntities db;

        public GravarEmail(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        /// <summary>
        /// PersisteEntidade decides whether SaveChanges runs here; importador skips the rebuild of
        /// the client's Email.
        /// </summary>
        public TAB_ClientesEmail Gravar(MV_Email Email, bool PersisteEntidade, Boolean importador = false)
        {
            try
            {

                TAB_ClientesEmail tab_email = new TAB_ClientesEmail();
                TipoDeValidacao enumTipoOperacao = TipoDeValidacao.INSERIR;
                if (Email.Edit)
                {
                    enumTipoOperacao = TipoDeValidacao.EDITAR;
                    tab_email = db.TAB_ClientesEmail.Find(Email.Cod);
                    if (tab_email == null)
                        throw new RegraDeNegocioException("Cadastro do E-mail não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                }

                // Read before Tipo is overwritten, so an e-mail that stops being general still
                // triggers the rebuild and drops out of the client's list.
                bool EraGeral = Email.Edit && tab_email.Tipo == TipoEmail.Geral;
                // A client object that is passed in is linked through the navigation property;
                // otherwise only the foreign key is set.
                if (Email.TAB_Clientes != null)
                    tab_email.TAB_Clientes = Email.TAB_Clientes;
                else
                    tab_email.CodClientes = Email.CodClientes;
                tab_email.Descricao = Email.Descricao;
                tab_email.Email = Email.Email;
                tab_email.Tipo = Email.TipoEmail;
                tab_email.UtilizarSolicitacaoAssinaturaEletronicaEmail = Email.UtilizarSolicitacaoAssinaturaEletronicaEmail;
                // Runs on the fully filled row, before it is added to the context or marked
                // modified.
                tab_email.Validar(enumTipoOperacao, db);



                if (Email.Edit)
                    db.Entry(tab_email).State = EntityState.Modified;
                else
                    db.TAB_ClientesEmail.Add(tab_email);


                // Nesse caso o importador cuida de atualizar o EmailGeral do cliente
                if ((tab_email.Tipo == TipoEmail.Geral || EraGeral) && !importador)
                {
                    // pesquisa e verificar se já vai existir o email do cliente
                    TAB_Clientes Cliente = new TAB_Clientes();

                    if (Email.TAB_Clientes != null)
                        Cliente = Email.TAB_Clientes;
                    else
                    {
                        // Local holds only entities already tracked by this context and runs no
                        // query; an untracked client is replaced by a stub that carries only Cod.
                        Cliente = db.TAB_Clientes.Local.Where(x => x.Cod == tab_email.CodClientes).FirstOrDefault();

                        if (Cliente == null)
                        {
                            Cliente = new TAB_Clientes();
                            Cliente.Cod = tab_email.CodClientes;
                        }
                    }

                    // pega todos os emails gerias(excluindo o atual) e coloca no TAB_Cliente.Email
                    List<string> EmailsGerais = db.TAB_ClientesEmail.Where(e => e.CodClientes == tab_email.CodClientes
                    && e.Cod != tab_email.Cod && e.Tipo == TipoEmail.Geral).Select(e => e.Email).ToList();
                    // The database query above cannot see rows added but not yet saved, so those
                    // come from Local, limited to general rows of the same client code and client
                    // reference.
                    EmailsGerais.AddRange(db.TAB_ClientesEmail.Local.Where(e => e != tab_email
                    && db.Entry(e).State == EntityState.Added && e.Tipo == TipoEmail.Geral
                    && e.CodClientes == tab_email.CodClientes && e.TAB_Clientes == tab_email.TAB_Clientes).Select(e => e.Email));


                    string EmailsGeraisConcatenado = string.Join(";", EmailsGerais);

                    // A trailing separator is added only when other e-mails exist, so the current
                    // address can be appended directly after it.
                    EmailsGeraisConcatenado = string.IsNullOrEmpty(EmailsGeraisConcatenado) ?
                    "" : string.Format("{0};", EmailsGeraisConcatenado);

                    // A general current e-mail goes last, with a separator only when others exist. For
                    // example, others "a@x" and "b@x" plus "c@x" give "a@x;b@x;c@x", and no others
                    // give "c@x".
                    Cliente.Email = tab_email.Tipo == TipoEmail.Geral ?
                    string.Format("{0}{1}", EmailsGeraisConcatenado, tab_email.Email) : string.Join(";", EmailsGerais);
                    // An untracked client or stub is attached as Unchanged, so only Email is
                    // written instead of inserting a new client.
                    if (db.Entry(Cliente).State == EntityState.Detached)
                        db.Entry(Cliente).State = EntityState.Unchanged;
                    // An added client is inserted whole, so no single property needs marking.
                    if (db.Entry(Cliente).State != EntityState.Added)
                        db.Entry(Cliente).Property(x => x.Email).IsModified = true;

                }

                if (PersisteEntidade)
                    db.SaveChanges();



                // Returned even when not saved, so the caller can save it later with the same
                // context.
                return tab_email;

            }
            catch (RegraDeNegocioException r)
            {
                // Business-rule failures are rethrown with the same message and the original as
                // inner exception; other exceptions pass through untouched.
                throw new RegraDeNegocioException(r.Message, r);
            }
        }

        public List<TAB_ClientesEmail> Gravar(List<MV_Email> Email, bool PersisteEntidade)
        {

            try
            {
                List<TAB_ClientesEmail> EmailsRetorno = new List<TAB_ClientesEmail>();

                TAB_ClientesEmail email = new TAB_ClientesEmail();
                // Each item goes through the single overload with importador false. With
                // PersisteEntidade true, every item is saved on its own, so a later failure leaves
                // earlier items saved. With false, later items see earlier unsaved general e-mails
                // through Local.
                foreach (MV_Email item in Email)
                {
                    email = Gravar(item, PersisteEntidade);
                    EmailsRetorno.Add(email);
                }
                return EmailsRetorno;
            }
            catch (RegraDeNegocioException r)
            {
                throw new RegraDeNegocioException(r.Message, r);
            }

        }
    }
}
