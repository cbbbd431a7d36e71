/*
 * Reads a client's e-mail records from the Entity Framework context for grid display and lookups,
 * and turns a ";"-separated string into e-mail view models. Every query runs against the one
 * context stored in db, which the constructor sets once. The IQueryable results are not executed
 * until the caller enumerates them. CarregarDados and RetornaEmailSolicitacaoAssinaturaEletronica
 * join e-mails to their client. RetornaEmailsCliente hands the concatenation to a database
 * function, and RetornaListaEmails only splits text and never queries the database.
 */
#region [Namespaces]
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Email.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI.WebControls;
#endregion [/Namespaces]

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Email
{
    public class ConsultarEmail
    {
        #region [Global]
        /// <summary>
        /// Context shared by every query here; the returned IQueryable objects stay bound to it, so
        /// it must remain usable until they are enumerated.
        /// </summary>
        private DataBaseEntities db;

        /// <summary>
        /// Passing an existing context lets these queries run inside the caller's context; with
        /// null or no argument a new DataBaseEntities is created.
        /// </summary>
        public ConsultarEmail(DataBaseEntities db = null)
        {
            #region [Inicializar]
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
            #endregion [/Inicializar]
        }

        #endregion [/Global]

        #region [Grid]

        /// <summary>
        /// Responsável por carregar a lista de emails a ser exibida na grid
        /// </summary>
        /// <param name="codClientes">Campo por onde deverá ser realizada a consulta</param>
        /// <param name="ordem">Campo utilizado na ordenação</param>
        /// <param name="direcaoOrdem">Ordenação da pesquisa</param>
        public IQueryable<MV_Email> CarregarDados(int codClientes, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // The inner join on CodClientes drops any e-mail row whose client code has no
            // TAB_Clientes row. Here the query is only composed, not executed.
            var campoDestino = db.TAB_ClientesEmail.Join(db.TAB_Clientes, em => em.CodClientes, cli => cli.Cod, (em, cli) => new { em, cli })
                .Where(h => h.em.CodClientes == codClientes)
                .Select(h => new MV_Email
                {
                    Cod = h.em.Cod,
                    CodClientes = h.cli.Cod,
                    Cliente = h.cli.Descricao,
                    Descricao = h.em.Descricao,
                    Email = h.em.Email,
                    TipoEmail = h.em.Tipo,
                    UtilizarSolicitacaoAssinaturaEletronicaEmail = h.em.UtilizarSolicitacaoAssinaturaEletronicaEmail
                });

            // ordena o campo de acordo com o escolhido
            switch (ordem)
            {
                // Sort names match exactly and case-sensitively; only Ascending sorts upward, and
                // any other direction sorts descending.
                case "Cod":
                    if (direcaoOrdem == SortDirection.Ascending) campoDestino = campoDestino.OrderBy(x => x.Cod); else campoDestino = campoDestino.OrderByDescending(x => x.Cod);
                    break;
                case "CodClientes":
                    if (direcaoOrdem == SortDirection.Ascending) campoDestino = campoDestino.OrderBy(x => x.CodClientes); else campoDestino = campoDestino.OrderByDescending(x => x.CodClientes);
                    break;
                case "Cliente":
                    if (direcaoOrdem == SortDirection.Ascending) campoDestino = campoDestino.OrderBy(x => x.Cliente); else campoDestino = campoDestino.OrderByDescending(x => x.Cliente);
                    break;
                case "Descricao":
                    if (direcaoOrdem == SortDirection.Ascending) campoDestino = campoDestino.OrderBy(x => x.Descricao); else campoDestino = campoDestino.OrderByDescending(x => x.Descricao);
                    break;
                case "Email":
                    if (direcaoOrdem == SortDirection.Ascending) campoDestino = campoDestino.OrderBy(x => x.Email); else campoDestino = campoDestino.OrderByDescending(x => x.Email);
                    break;
                // An empty ordem, an unknown name, or a field such as TipoEmail lands here and
                // always sorts by Cod descending, ignoring direcaoOrdem. For example, ordem
                // "TipoEmail" with Ascending still lists the highest Cod first.
                default:
                    campoDestino = campoDestino.OrderByDescending(x => x.Cod);
                    break;
            }

            // Returned unexecuted, so any paging or filters the caller appends are translated into
            // the same SQL query.
            return campoDestino;
        }
        #endregion [/Grid]

        #region [Retornos]
        /// <summary>
        /// Responsável por retornar os mesmos emails do cliente do mesmo tipo (Setor, FreteNFe...)concantenados por ";"
        /// </summary>
        /// <param name="CodClientes"></param>
        public string RetornaEmailsCliente(int CodClientes, TipoEmail Tipo)
        {
            // The enum is turned into the id EnumHelper gives for it, because the database
            // function takes an int.
            int tipo = EnumHelper.RetornaIdDoEnumerado(Tipo);
            // The function is evaluated inside the query for the matching client row; if no client
            // has that code, FirstOrDefault returns null instead of throwing.
            return db.TAB_Clientes.Where(cli => cli.Cod == CodClientes).Select(cli => db.FUN_EmailCliente(cli.Cod, tipo)).FirstOrDefault();
        }
        #endregion [/Retronos]

        #region [Métodos]
        /// <summary>
        /// Responsável por converter a lista de strings em List do tipo MV_Email.
        /// </summary>
        /// <param name="Email">Emails separados por ";"</param>
        /// <param name="Tipo">Tipo do e-mail</param>
        /// <param name="CodClientes">Código do cliente</param>
        /// <returns></returns>
        public List<MV_Email> RetornaListaEmails(string Email, TipoEmail Tipo, int CodClientes)
        {
            try
            {
                #region [Inicializar]
                List<MV_Email> listaEmailAdicionar = new List<MV_Email>();
                var listEmail = Email.Split(';').ToList();

                MV_Email objemail = new MV_Email();
                #endregion [/Inicializar]

                #region [execucao]
                foreach (var item in listEmail)
                {
                    #region [Formatar e preencher o obj]
                    // A fresh object per item is needed; reusing one instance would make every
                    // list entry the same object, holding the last e-mail.
                    objemail = new MV_Email();
                    objemail.Descricao = string.Empty;
                    objemail.Email = item.Trim();
                    objemail.TipoEmail = Tipo;
                    objemail.CodClientes = CodClientes;
                    #endregion [/Formatar e preencher o obj]

                    #region [Add o obj a lista]
                    listaEmailAdicionar.Add(objemail);
                    #endregion [/Add o obj a lista]
                }
                #endregion [/execucao]

                return listaEmailAdicionar;
            }
            catch (RegraDeNegocioException ex)
            {
                // Only RegraDeNegocioException is caught and rewrapped with the same message; any
                // other exception propagates unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// Responsável por retornar lista de emails que recebem o solicitação de assinatura eletronica
        /// </summary>
        /// <param name="codClientes">codigo cliente usado no filtro da consulta</param>
        public IQueryable<MV_Email> RetornaEmailSolicitacaoAssinaturaEletronica(int codClientes)
        {
            // Keeps only rows flagged true for electronic signature requests, with no ordering.
            // The projection fills only Email, so the other MV_Email fields keep their defaults.
            var campoDestino = db.TAB_ClientesEmail.Join(db.TAB_Clientes, em => em.CodClientes, cli => cli.Cod, (em, cli) => new { em, cli })
                .Where(h => h.em.CodClientes == codClientes && h.em.UtilizarSolicitacaoAssinaturaEletronicaEmail == true)
                .Select(h => new MV_Email
                {
                    Email = h.em.Email
                });

            return campoDestino;
        }
        #endregion [/Métodos]
    }
}
