/*
 * Sends one message from a user through up to three channels (internal mailbox, e-mail and
 * WhatsApp) and files copies in the sender's Enviados box. Enviar checks the channel flags and
 * recipients. It then walks the internal recipient codes, collecting their e-mail addresses and
 * saving inbox and sender rows through GravarMensagem. After that it sends a single e-mail to the
 * whole address list and finally hands off to EnviarWhatsApp. EnviarWhatsApp builds order or
 * pre-sale parameters, sends to each employee phone and stores the newest logged provider text as
 * the sender's copy. Every step shares the one DataBaseEntities context held by the instance.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Email;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.MVs;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Nota.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Mensagens.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Email;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Mensagens
{
    public class EnviarMensagem
    {
        /// <summary>
        /// The same context is passed to every GravarMensagem and message helper created here, so
        /// all of them track and save through one unit of work.
        /// </summary>
        DataBaseEntities db;
        /// <summary>
        /// Uses the caller's context when one is given, so saves join the caller's work; otherwise
        /// it opens its own DataBaseEntities.
        /// </summary>
        public EnviarMensagem(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// At least one channel flag must be set, or a RegraDeNegocioException is thrown. Internal
        /// or WhatsApp sends need internal codes, e-mail needs a non-empty list of well-formed
        /// addresses, and WhatsApp needs a nonzero configurator code. destinatariosInternos must be
        /// non-null in every case because its Count is read below.
        /// </summary>
        public void Enviar(int codUsuariosRemetente, string assunto, string texto, List<int> destinatariosInternos, List<string> destinatariosEmail, bool mensagemInterna, bool email, bool whatsapp = false, TipoConteudoMensagem? tipo = null, int codPedidosPreVenda = 0, int codConfiguradorEnvioMensagem = 0, byte[] arquivo = null)
        {
            if ((mensagemInterna == false) && (email == false) && whatsapp == false)
                throw new RegraDeNegocioException("Forma de envio não informada");

            // An e-mail-only send may leave the internal list empty; the addresses then come from
            // destinatariosEmail alone.
            if ((mensagemInterna || whatsapp ) && (destinatariosInternos.Count == 0))
                throw new RegraDeNegocioException("Destinatário não informado");


            if (email)
            {
                if (destinatariosEmail.Count == 0)
                    throw new RegraDeNegocioException("E-mail do destinatário não informado");

                // This check covers the addresses the caller passed in. Addresses taken from user
                // records are appended later, after this loop.
                foreach (string emails in destinatariosEmail)
                {
                    if (!Evvavex.Util.ValidacoesHelper.ValidaEmail(emails))
                        throw new RegraDeNegocioException(string.Format("Email informado está no formato inválido. {0}", emails));
                }

            }

            if(whatsapp && codConfiguradorEnvioMensagem == 0)
                throw new RegraDeNegocioException("Configuração de envio não informada");

            //Variáveis
            string emailDestinatario = String.Empty;
            int codDestinatarioInterno = 0;

            // A null or empty subject is replaced, so the inbox rows, sender copies and the e-mail
            // all carry a subject.
            if (String.IsNullOrEmpty(assunto))
                assunto = "(sem assunto)";

            if (destinatariosInternos.Count > 0)
            {
                for (int i = 0; i < destinatariosInternos.Count; i++)
                {
                    // The code is copied into a local that the query lambda captures.
                    // FirstOrDefault runs the query at once, so each pass looks up its own user.
                    codDestinatarioInterno = destinatariosInternos[i];

                    //Recupera o email do destinatário
                    var usuariosDestinatario = db.TAB_Usuarios.Where(usu => usu.Cod == codDestinatarioInterno).Select(usu => new MV_UsuariosDestinatario() { Cod = usu.Cod, Descricao = usu.Descricao, Email = usu.Email }).FirstOrDefault();

                    // Appends the user's registered address to the caller's destinatariosEmail
                    // list, so it receives the single e-mail sent later; users with no address are
                    // skipped. For example, codes [5, 7] where only user 5 has an address, with a
                    // caller list ["a@x"], give ["a@x", user 5's address].
                    if(email)
                    {
                        emailDestinatario = usuariosDestinatario.Email;

                        //Se foi encontrado e-mail, adiciona
                        if (!String.IsNullOrEmpty(emailDestinatario))
                            destinatariosEmail.Add(emailDestinatario);
                    }                    

                    if (mensagemInterna)
                    {
                        //Salva mensagem que será visualizada pelo cliente
                        try
                        {
                            // The inbox row for this recipient is unread with no read date.
                            // Gravar(m, true) commits it immediately, so recipients handled before
                            // a failure keep their saved rows.
                            MV_Mensagem m = new MV_Mensagem
                            {
                                CodUsuariosDestinatario = destinatariosInternos[i],
                                CodUsuariosRemetente = codUsuariosRemetente,
                                EmailDestinatarios = "",
                                Assunto = assunto,
                                Texto = texto,
                                DataEnvio = DateTime.Now,
                                Lida = false,
                                DataLeitura = null,
                                TipoCaixaMensagem = TipoCaixaMensagem.CaixaEntrada
                            };
                            // The sender copy records destinatariosEmail as it stands now, which
                            // includes any addresses appended for this and earlier recipients.
                            new GravarMensagem(db).Gravar(m, true);

                            //Salva cópia da mensagem para o remetente
                            GravaMensagemRemetente(destinatariosInternos[i], codUsuariosRemetente, destinatariosEmail, assunto, texto);

                        }
                        catch (RegraDeNegocioException ex)
                        {
                            // Only business-rule errors get the prefix; other exception types pass
                            // through unchanged.
                            throw new RegraDeNegocioException("Erro ao enviar mensagem interna: "+ ex.Message);
                        }
                    }

                }
            }

            // This runs after the loop, so the address list also holds the addresses gathered from
            // internal users.
            if (email)
            {
                //Envia e-mail
                try
                {
                    // A single e-mail goes to every address through the default e-mail
                    // configuration. The sender copy that follows has no destination user and
                    // lists all the addresses.
                    List<DestinatarioEmail> destinatarios = new List<DestinatarioEmail>();
                    destinatariosEmail.ForEach(x => destinatarios.Add(new DestinatarioEmail(x)));
                    new ERP.Dominio.RegrasDeNegocio.Email.Email(db, ERP.Dominio.RegrasDeNegocio.Email.Email.OrigemConfiguracao.EmailPadrao).EnviarEmail(assunto, destinatarios, String.Empty, texto);

                    //Salva cópia da mensagem para o remetente
                    GravaMensagemRemetente(null, codUsuariosRemetente, destinatariosEmail, assunto, texto);
                }
                catch (RegraDeNegocioException ex)
                {
                    throw new RegraDeNegocioException("Erro ao enviar mensagem de email: " + ex.Message);
                }
            }

            // WhatsApp runs last, after any internal rows and the e-mail copy have already been
            // committed.
            if(whatsapp)
            {
                EnviarWhatsApp(codConfiguradorEnvioMensagem, destinatariosInternos, codPedidosPreVenda, codUsuariosRemetente, assunto, tipo, arquivo);
            }            

        }
        
        /// <summary>
        /// Maps a contact code to the first user whose CodContatos matches, then sends an
        /// internal-only message from the session user. If no user matches, FirstOrDefault yields
        /// 0, and that 0 is passed on as the recipient code.
        /// </summary>
        public void EnviaMensagemResponsavelCRM(int codResponsavelDestinatario, string assunto, string texto)
        {
            var codUsuariosDestinatario = db.TAB_Usuarios.Where(u => u.CodContatos == codResponsavelDestinatario)
                                                         .Select(u => u.Cod).FirstOrDefault();

            // Returns without sending when the responsible user is the session user.
            if (codUsuariosDestinatario == db.SessionUser.Cod)//não envia a mensagem para o próprio usuário
                return;

            List<int> destinatariosInternos = new List<int>() { codUsuariosDestinatario };

            Enviar(db.SessionUser.Cod, assunto, texto, destinatariosInternos, new List<string>(), true, false);
        }

        public void EnviarWhatsApp(int codConfiguradorEnvioMensagem, List<int> destinatariosInternos, int codPedidosPreVenda, int codUsuariosRemetente, string assunto, TipoConteudoMensagem? tipo, byte[] arquivo = null)
        {
            // Shared send parameters: the order or pre-sale key, the configurator and an optional
            // attachment.
            var parametrosEnvio = new MV_MensagemEspecifica
            {
                Cod = codPedidosPreVenda,
                CodConfiguradorEnvioMensagem = codConfiguradorEnvioMensagem,
                Arquivo = arquivo
            };

            // Joins users to their employee records, so a user with no employee record drops out.
            // ToList materialises the result because it is read three times below.
            var funcionariosDestinatario = (from u in db.TAB_Usuarios
                                            join f in db.TAB_Funcionarios on u.CodFuncionarios equals f.Cod
                                            where destinatariosInternos.Contains(u.Cod)
                                            select new
                                            {
                                                Cod = f.Cod,
                                                Usuario = u.Cod,
                                                Telefone = f.Telefone
                                            }).ToList();


            // When tipo is neither Pedido nor PreVenda, this fresh instance is what the null check
            // below receives.
            MV_ParametrosEnvioMensagemEspecifica parametrosMensagemEspecifica = new MV_ParametrosEnvioMensagemEspecifica();

            if(tipo == TipoConteudoMensagem.Pedido)
            {
                // The order's status, or 0 when the status is null, lets MensagemPedido choose the
                // parameters for the order's current state.
                parametrosEnvio.CodStatus = db.TAB_Pedidos.AsNoTracking().FirstOrDefault(x => x.Cod == codPedidosPreVenda).Status ?? 0;

               parametrosMensagemEspecifica = new MensagemPedido(db).RetornaParametrosEnvioMensagem(parametrosEnvio);
            }
            else if(tipo == TipoConteudoMensagem.PreVenda)
            {
                // The pre-sale status is taken the same way, with a null status becoming 0.
                parametrosEnvio.CodStatus = db.TAB_PreVenda.AsNoTracking().FirstOrDefault(x => x.Cod == codPedidosPreVenda).Status ?? 0;

                parametrosMensagemEspecifica = new MensagemPreVenda(db).RetornaParametrosEnvioMensagem(parametrosEnvio);
            }


            // When no parameters are produced, nothing is sent and no sender copies are saved.
            if (parametrosMensagemEspecifica?.ParametrosEnvioMensagem == null)
                return;

            // One parameters object is reused for every employee. Its destination fields are
            // overwritten on each pass before the send.
            parametrosMensagemEspecifica.ParametrosEnvioMensagem.OrigemContato = OrigemContato.Funcionario;
            foreach (var funcionarioDestinatario in funcionariosDestinatario)
            {
                parametrosMensagemEspecifica.ParametrosEnvioMensagem.CodFuncionarios = funcionarioDestinatario.Cod;
                parametrosMensagemEspecifica.ParametrosEnvioMensagem.TelefoneDestinatario = funcionarioDestinatario.Telefone;

                // An employee with no phone is skipped for sending but still gets a sender copy
                // below.
                if (!string.IsNullOrEmpty(parametrosMensagemEspecifica.ParametrosEnvioMensagem.TelefoneDestinatario))
                {
                    // A new EnvioMensagem is built for each recipient from the configured provider
                    // type and its assembled configuration.
                    new ERP.Dominio.RegrasDeNegocio.EnvioMensagem.EnvioMensagem(parametrosMensagemEspecifica.EnvioMensagem.TipoProvedor, parametrosMensagemEspecifica.EnvioMensagem.MontaConfiguracao(), db).EnviarMensagem(parametrosMensagemEspecifica.ParametrosEnvioMensagem);
                }
            }

            // The stored text is the newest logged provider message (highest Cod) whose contact
            // number matches any recipient phone. That one text is shared by all the copies.
            List<string> telefones = funcionariosDestinatario.Select(x => x.Telefone).ToList();            
            
            //Obtém conteudo da mensagem salva no log.            
            var conteudoMensagem = db.TAB_MensagensProvedores.Where(msg => telefones.Contains(msg.TAB_ProvedoresContatos.Numero))
                                    .OrderByDescending(msg => msg.Cod).Select(msg => msg.ConteudoMensagem).FirstOrDefault();
            foreach (var funcionarioDestinatario in funcionariosDestinatario)
            {
                // One sender copy is saved per joined employee, addressed to that employee's user
                // code and with no e-mail list.
                GravaMensagemRemetente(funcionarioDestinatario.Usuario, codUsuariosRemetente, null, assunto, conteudoMensagem);
            }
        }

        /// <summary>
        /// Saves a sender-side row marked read in the Enviados box and commits it at once. E-mail
        /// recipients are joined with ";", so ["a@x", "b@y"] becomes "a@x;b@y"; a null list becomes
        /// "". The send date goes through ConversorHelper.Date.
        /// </summary>
        private void GravaMensagemRemetente(int? codUsuariosDestinatario, int codUsuariosRemetente, List<string> emailDestinatarios, string assunto, string texto)
        {
            MV_Mensagem m = new MV_Mensagem
            {
                CodUsuariosDestinatario = codUsuariosDestinatario,
                CodUsuariosRemetente = codUsuariosRemetente,
                EmailDestinatarios = emailDestinatarios == null ? "" : String.Join(";", emailDestinatarios),
                Assunto = assunto,
                Texto = texto,
                DataEnvio = Evvavex.Util.ConversorHelper.Date(DateTime.Now),
                Lida = true,
                DataLeitura = null,
                TipoCaixaMensagem = TipoCaixaMensagem.Enviados
            };
            new GravarMensagem(db).Gravar(m, true);
        }
    }
}
