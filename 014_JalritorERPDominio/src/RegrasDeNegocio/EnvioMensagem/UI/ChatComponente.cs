/*
 * Builds the recent-contacts list of a chat panel, either as HTML section markup or as JSON. The
 * constructor only composes a LINQ query over TAB_Usuarios and stores it in _contatos. It never
 * materializes the query, so every call to MontaContatosRecentes or GeraJsonContatos runs it again
 * against the context. The context therefore has to stay usable for the life of the object.
 */
using Evvavex.Util;
using Evvavex.Serialization.Json;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.UI.Entidades;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Text;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.UI
{
    public class ChatComponente
    {
        private readonly DataBaseEntities _db;

        /// <summary>
        /// This holds a deferred query, not a list. Changes made to the enumerated objects are not
        /// kept for the next enumeration.
        /// </summary>
        private IEnumerable<DadosContato> _contatos { get; set; }

        public ChatComponente(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
            BuscaContatosRecentes();
        }

        public string MontaContatosRecentes()
        {
            return GeraComponenteContatos(_contatos);
        }

        private void BuscaContatosRecentes()
        {
            // No ordering is applied, so the database decides which 15 users are returned.
            var consulta = _db.TAB_Usuarios.AsNoTracking()
                                           .Take(15)
                                           .AsQueryable();

            // For each user, up to 15 messages are loaded whose contact row has CodUsuarios equal
            // to the user's code. Only their text is projected.
            _contatos = consulta.Select(contato => new DadosContato
            {
                Cod = contato.Cod,
                Nome = contato.Descricao,
                ImagemPerfil = string.Empty,
                DataUltimaMensagem = DateTime.Now,
                TipoContato = TipoReceptorMensagem.Usuario,
                UltimaMensagem = "Teste Ultima Mensagem",
                Mensagens = _db.TAB_MensagensProvedores.Where(mensagem => mensagem.TAB_ProvedoresContatos.CodUsuarios == contato.Cod).Take(15).Select(mensagem => new MensagemContato { ConteudoMensagem = mensagem.ConteudoMensagem }).ToList()
            });
        }

        /// <summary>
        /// Runs the query again and serializes all contacts, including each nested message list.
        /// </summary>
        public string GeraJsonContatos()
        {
            return JsonHelper.SerializeObject(_contatos);
        }

        /// <summary>
        /// Writes one section element per contact. Name, picture and last message are HTML-encoded
        /// before they are inserted.
        /// </summary>
        private string GeraComponenteContatos(IEnumerable<DadosContato> contatos)
        {
            var componentes = new StringBuilder();

            foreach (var contato in contatos)
            {
                // Texts of 77 characters or more are cut to 74 characters plus "...". An
                // 80-character text becomes 77 characters, and a 76-character text is left as it
                // is.
                if (contato.UltimaMensagem.Length >= 77)
                {
                    contato.UltimaMensagem = contato.UltimaMensagem.Substring(0, 74) + "...";
                }

                //Montando componente
                componentes.AppendLine(string.Format(" <section class='chat_list' data-idcontato='{0}' data-tipocontato='{1}'> ", contato.Cod, contato.TipoContato.RetornaIdDoEnumerado()));
                componentes.AppendLine("    <div class='chat_people'> ");
                componentes.AppendLine("        <div class='chat_img'> ");
                componentes.AppendLine("            <img src='" + WebUtility.HtmlEncode(contato.ImagemPerfil) + "' alt='joana'> ");
                componentes.AppendLine("        </div> ");
                componentes.AppendLine("        <div class='chat_ib'> ");
                componentes.AppendLine("            <h5>" + WebUtility.HtmlEncode(contato.Nome) + " <span class='chat_date'>Dec 25</span></h5> ");
                componentes.AppendLine("            <p>" + WebUtility.HtmlEncode(contato.UltimaMensagem) + "</p> ");
                componentes.AppendLine("        </div> ");
                componentes.AppendLine("    </div> ");
                componentes.AppendLine(" </section> ");
            }

            return componentes.ToString();
        }
    }
}
