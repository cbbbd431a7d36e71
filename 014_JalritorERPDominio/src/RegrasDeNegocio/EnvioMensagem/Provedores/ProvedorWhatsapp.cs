/*
 * Sends WhatsApp messages, documents, images and default replies through the integration client,
 * and manages message templates and media for it. A text send strips the phone to digits and
 * validates it, which may add a 55 prefix. It then finds or creates the matching contact by
 * number, stores that contact's code on the parameters, and sends either a document or text. The
 * base provider methods run only after the client marks the message as sent. One database context
 * is shared with every helper the class creates, so lookups, contact inserts and failure records
 * all go through it. Business-rule failures are recorded and then rethrown with the same message.
 */
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Helpers;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Mensagens;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores.Validacoes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ProvedoresContatos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ProvedoresContatos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.FinanceiroDRE;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores
{
    using ConfiguracoesEnvioMensagem = Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores.Entidades.ConfiguracoesEnvioMensagem;
    public class ProvedorWhatsapp : Provedor
    {
        /// <summary>
        /// The integration client is built once in the constructor from config.ConfigWhatsapp, and
        /// every send and template call goes through it.
        /// </summary>
        private readonly Jalritor.Integracoes.Mensagens.Whatsapp.Whatsapp _whatsapp;
        private readonly DataBaseEntities _db;

        /// <summary>
        /// When config has no WhatsApp parameters, they are built from CodConfiguradorProvedores
        /// and written back onto the caller's config object. Without a db, a new context is
        /// created. The given context also records the history, with its session user.
        /// </summary>
        public ProvedorWhatsapp(ConfiguracoesEnvioMensagem config, DataBaseEntities db = null) : base(db)
        {
            // The context must exist before the next line runs, because WhatsappHelper reads
            // through it to build missing parameters.
            _db = db ?? new DataBaseEntities();

            if (config.ConfigWhatsapp == null) config.ConfigWhatsapp = new WhatsappHelper(_db).MontaParametrosIntegracao(config.CodConfiguradorProvedores);

            _whatsapp = new Jalritor.Integracoes.Mensagens.Whatsapp.Whatsapp(config.ConfigWhatsapp);
        }

        public override void EnviarMensagem(ParametrosEnvioMensagem envioMensagem)
        {
            try
            {
                // Sending is skipped silently, with no record and no error, when the session
                // user's client code equals the fixed code from EnumCodigoClienteFixo.
                if (_db.SessionUser.CodigoCliente == (int)EnumCodigoClienteFixo.EmpresaJalvoTro) return;

                // The number is normalised before validation, so the value that is validated is
                // the same one stored on the contact and sent.
                envioMensagem.TelefoneDestinatario = TextoHelper.SomenteNumeros(envioMensagem.TelefoneDestinatario);

                // Validar either returns true or throws. When it throws, it has already set
                // ErroValidacao, which steers the catch below. It may also add a 55 prefix to
                // TelefoneDestinatario.
                if (new ValidaEnvioWhatsapp(envioMensagem).Validar())
                {
                    var mvContato = new MV_ProvedoresContatos
                    {
                        CodClientes = envioMensagem.CodClientes,
                        CodTelefones = envioMensagem.CodTelefones,
                        CodFuncionarios = envioMensagem.CodFuncionarios,
                        CodUsuarios = envioMensagem.CodUsuarios,
                        Numero = envioMensagem.TelefoneDestinatario,
                        Descricao = envioMensagem.TelefoneDestinatario,
                        Origem = envioMensagem.OrigemContato ?? OrigemContato.Telefone
                    };

                    // The lookup uses the validated number, including any added 55 prefix, so a
                    // contact saved earlier in that form is reused. Otherwise Novo inserts the
                    // contact and saves it at once, which gives it a Cod.
                    var contato = new PesquisarContato(_db).Pesquisar(mvContato.Numero);
                    if (contato == null) contato = new GravarProvedoresContatos(_db).Novo(mvContato, true);

                    // EnviarMensagemDocumento uses this code to choose the folder where the file
                    // is stored.
                    envioMensagem.CodProvedoresContatos = contato.Cod;

                    if (envioMensagem.Whatsapp.EnviarDocumento)
                        EnviarMensagemDocumento(envioMensagem);
                    else
                    {
                        _whatsapp.EnviarMensagem(envioMensagem);

                        // History is written through the base provider only when the client
                        // reports success.
                        if (envioMensagem.MensagemEnviadaComSucesso) base.EnviarMensagem(envioMensagem);
                    }
                }
            }
            catch (RegraDeNegocioException e)
            {
                // A failure that is not from validation is recorded with Gravar, unless the
                // message was already sent or already recorded; this avoids a second history row.
                // A failure from EnviarMensagemDocumento also arrives here, after its own catch
                // has already run.
                if (!envioMensagem.ErroValidacao)
                {
                    envioMensagem.Erro = e.Message;

                    if (!envioMensagem.MensagemEnviadaComSucesso && !envioMensagem.GravouHistoricoMensagem)
                        new GravarMensagem(_db).Gravar(envioMensagem);
                }
                else
                {
                    // A validation failure goes through GravarErro whatever the send flags say,
                    // since validation runs before anything is sent.
                    envioMensagem.Erro = e.Message;
                    new GravarMensagem(_db).GravarErro(envioMensagem);
                }

                throw new RegraDeNegocioException(e.Message);
            }
        }

        /// <summary>
        /// Requires a file and the system's external address. Called from EnviarMensagem, it runs
        /// after the contact code is set; called directly with a null CodProvedoresContatos, it
        /// uses folder 0.
        /// </summary>
        public override void EnviarMensagemDocumento(ParametrosEnvioMensagem envioMensagem)
        {
            try
            {
                var helper = new WhatsappHelper(_db);

                if (envioMensagem.Whatsapp.Arquivo == null)
                    throw new RegraDeNegocioException("Documento não informado para o envio da mensagem.");

                // A blank external address stops the send before any file is saved; a non-blank
                // one is passed to SalvarArquivo.
                var enderecoExterno = _db.ConfGeral.EnderecoExternoSistema;
                if (string.IsNullOrWhiteSpace(enderecoExterno))
                    throw new RegraDeNegocioException("Endereço externo não informado para envio de documento na mensagem do whatsapp.");

                var pathCliente = new PathCliente(_db.SessionUser.CodigoCliente);
                var pasta = pathCliente.ArquivosProvedoresContatos(envioMensagem.CodProvedoresContatos ?? 0);
                var anexo = helper.RetornaNomeArquivo(envioMensagem.Whatsapp.NomeTemplate, envioMensagem.TelefoneDestinatario);
                // The returned id and the folder/name path are stored on the parameters before the
                // client is called.
                envioMensagem.Whatsapp.IdArquivo = ArquivosHelper.SalvarArquivo(envioMensagem.Whatsapp.Arquivo, pasta, anexo, envioMensagem.Whatsapp.MIMEType, true, enderecoExterno);
                envioMensagem.Whatsapp.CaminhoArquivo = pasta + "/" + anexo;

                // A MIME type such as "image/png" starts with "image" and goes as an image;
                // "application/pdf" goes as a document.
                if (envioMensagem.Whatsapp.MIMEType.StartsWith("image"))
                    _whatsapp.EnviarMensagemImagem(envioMensagem);
                else
                    _whatsapp.EnviarMensagemDocumento(envioMensagem);

                if (envioMensagem.MensagemEnviadaComSucesso) base.EnviarMensagemDocumento(envioMensagem);
            }
            catch (RegraDeNegocioException e)
            {
                envioMensagem.Erro = e.Message;

                // This uses the same guard as EnviarMensagem: record only if the message was not
                // sent and not already recorded. Validation errors get no separate path here.
                if (!envioMensagem.MensagemEnviadaComSucesso && !envioMensagem.GravouHistoricoMensagem)
                    new GravarMensagem(_db).Gravar(envioMensagem);

                throw new RegraDeNegocioException(e.Message);
            }
        }

        /// <summary>
        /// When a file is given, it is uploaded first and the returned id is put on parameters, so
        /// the template request carries it. The id is then copied onto the result for the caller.
        /// </summary>
        public override MV_RetornoCriacaoTemplate CriarTemplate(MV_CriarEditarTemplate parametros)
        {
            if (parametros.Arquivo != null)
            {
                parametros.IdUploadArquivo = _whatsapp.SalvarMidia(new MV_SalvarMidia
                {
                    Arquivo = parametros.Arquivo,
                    MediaType = parametros.MediaType
                });
            }

            var retorno = _whatsapp.CriarTemplateMensagem(parametros);
            retorno.IdUploadArquivo = parametros.IdUploadArquivo;

            return retorno;
        }

        /// <summary>
        /// Follows the same upload-then-call order as CriarTemplate, but calls
        /// EditarTemplateMensagem.
        /// </summary>
        public override MV_RetornoCriacaoTemplate EditarTemplate(MV_CriarEditarTemplate parametros)
        {
            if (parametros.Arquivo != null)
            {
                parametros.IdUploadArquivo = _whatsapp.SalvarMidia(new MV_SalvarMidia
                {
                    Arquivo = parametros.Arquivo,
                    MediaType = parametros.MediaType
                });
            }

            var retorno = _whatsapp.EditarTemplateMensagem(parametros);
            retorno.IdUploadArquivo = parametros.IdUploadArquivo;

            return retorno;
        }

        public override void ExcluirTemplate(MV_ExcluirTemplate parametros)
        {
            _whatsapp.ExcluirTemplate(parametros);
        }

        public override string SalvarMidia(MV_SalvarMidia parametros)
        {
            return _whatsapp.SalvarMidia(parametros);
        }

        public override bool TestarComunicacao() => _whatsapp.TestarComunicacao();

        public System.Collections.Generic.List<MV_CriarTemplateWhatsapp> BuscarTemplates() => _whatsapp.ConsultarTemplates();

        /// <summary>
        /// Unlike EnviarMensagem, this does not reduce the phone to digits and does not look up or
        /// create a contact. Failures are not caught or recorded here, so a validation failure
        /// propagates with ErroValidacao set.
        /// </summary>
        public override void EnviarRespostaPadrao(ParametrosEnvioMensagem envioMensagem)
        {
            if (_db.SessionUser.CodigoCliente == (int)EnumCodigoClienteFixo.EmpresaJalvoTro) return;

            if (new ValidaEnvioWhatsapp(envioMensagem).Validar())
            {
                _whatsapp.EnviarRespostaPadrao(envioMensagem);

                if (envioMensagem.MensagemEnviadaComSucesso) base.EnviarRespostaPadrao(envioMensagem);
            }
        }
    }
}
