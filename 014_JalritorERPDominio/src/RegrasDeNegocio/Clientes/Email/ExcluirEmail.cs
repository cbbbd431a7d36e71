/*
 * Deletes client e-mail rows, either every row of one client or a single row, and validates each
 * one for deletion first. Both methods keep the client's own Email field in step: it is emptied
 * when all rows go, and rebuilt from the remaining general e-mails when a general one goes. Each
 * method saves its own changes.
 */
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Email
{
    public class ExcluirEmail
    {
        private DataBaseEntities db;

        /// <summary>
        /// A given context lets this work share tracked entities with other classes; otherwise the
        /// class opens its own.
        /// </summary>
        public ExcluirEmail(DataBaseEntities db = null)
        {

            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();

        }

        public void ExcluirTodos(int codClientes)
        {
            TAB_Clientes cliente = db.TAB_Clientes.Find(codClientes);

            if (cliente == null)
                throw new RegraDeNegocioException("Cliente não encontrado.");

            // realiza as validações
            foreach (TAB_ClientesEmail email in cliente.TAB_ClientesEmail)
            {
                // All rows are validated before any is removed, so one failing validation throws
                // and nothing is deleted.
                email.Validar(TipoDeValidacao.EXCLUIR, db);
            }

            db.TAB_ClientesEmail.RemoveRange(cliente.TAB_ClientesEmail);
            cliente.Email = string.Empty;
            // Marking only Email modified makes SaveChanges write that single column of the
            // client.
            db.Entry(cliente).Property(x => x.Email).IsModified = true;
            db.SaveChanges();
        }

        public void Excluir(int Cod)
        {

            TAB_ClientesEmail email = db.TAB_ClientesEmail.Find(Cod);

            if (email == null)
                throw new RegraDeNegocioException("E-mail não encontrado.");

            // se for geral, vai reorganizar os emails gerais do cliente
            email.Validar(TipoDeValidacao.EXCLUIR, db);


            // Only general e-mails are listed in the client's Email field, so other types are
            // removed without touching the client.
            if (email.Tipo == TipoEmail.Geral)
            {
                TAB_Clientes Cliente = new TAB_Clientes();
                Cliente = email.TAB_Clientes;

                // pega todos os emails gerias(excluindo o atual) e coloca no TAB_Cliente.Email
                List<string> EmailsGerais = db.TAB_ClientesEmail.Where(e => e.CodClientes == email.CodClientes
                && e.Cod != email.Cod && e.Tipo == TipoEmail.Geral).Select(e => e.Email).ToList();

                // Joined with no trailing separator: remaining "a@x" and "b@x" give "a@x;b@x", and
                // no remaining general e-mails give an empty string.
                string EmailsGeraisConcatenado = string.Join(";", EmailsGerais);

                Cliente.Email = string.Format("{0}", EmailsGeraisConcatenado);

                db.Entry(Cliente).Property(x => x.Email).IsModified = true;
            }

            // The removal and the client update are written by the same SaveChanges call.
            db.TAB_ClientesEmail.Remove(email);
            db.SaveChanges();

        }
    }
}
