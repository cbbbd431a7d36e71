/*
 * Writes the history of provider messages. Gravar adds a row to TAB_MensagensProvedores, and
 * GravarErro adds a JSON description to TAB_MensagensProvedoresErros. Each method saves at once
 * with SaveChanges. Before storing, both fill template placeholders through
 * UtilsTemplate.MontaMensagem when template components exist. Both use the session user when no
 * user code is given.
 */
using Evvavex.Serialization.Json;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates;
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Mensagens
{
    public class GravarMensagem
    {
        private readonly DataBaseEntities _db;

        public GravarMensagem(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// mvMensagem.Whatsapp must not be null. The null-conditional checks above do not cover the
        /// later direct reads, so a null Whatsapp throws NullReferenceException.
        /// </summary>
        public void Gravar(ParametrosEnvioMensagem mvMensagem, int codUsuarios = 0)
        {
            var mensagem = new TAB_MensagensProvedores();
            var conteudoMensagem = mvMensagem.ConteudoMensagem;

            // If Whatsapp or ComponentesTemplate is null, the lifted comparison is false and the
            // raw ConteudoMensagem is stored unchanged.
            if (mvMensagem.Whatsapp?.ComponentesTemplate?.Count > 0)
                conteudoMensagem = UtilsTemplate.MontaMensagem(mvMensagem.ConteudoMensagem, mvMensagem.Whatsapp.ComponentesTemplate);

            // Zero means no user was given. The code of the user in the context's session is taken
            // instead.
            if (codUsuarios == 0)
                codUsuarios = _db.SessionUser.Cod;

            mensagem.CodProvedoresContatos = mvMensagem.CodProvedoresContatos;
            mensagem.CodConfiguradorProvedores = mvMensagem.Whatsapp.CodConfiguradorProvedores;
            mensagem.CodTemplatesMensagens = mvMensagem.Whatsapp.CodTemplatesMensagens;
            mensagem.IdMensagemMeta = mvMensagem.Whatsapp?.IdTemplateMensagemMeta;
            mensagem.ConteudoMensagem = conteudoMensagem;
            mensagem.CodUsuarios = codUsuarios;
            mensagem.Erro = mvMensagem.Erro;
            mensagem.MensagemRecebida = mvMensagem.Whatsapp.MensagemRecebida;
            mensagem.CaminhoArquivo = mvMensagem.Whatsapp.CaminhoArquivo;
            mensagem.DataEnvio = DateTime.Now;

            // NomeArquivo is recorded only for document sends. CaminhoArquivo is copied in every
            // case.
            if (mvMensagem.Whatsapp.EnviarDocumento)
            {
                mensagem.NomeArquivo = mvMensagem.Whatsapp.NomeArquivo;
            }

            _db.TAB_MensagensProvedores.Add(mensagem);
            _db.SaveChanges();

            // This flag is set only after SaveChanges returns. If saving throws, the flag stays as
            // it was.
            mvMensagem.GravouHistoricoMensagem = true;
        }

        /// <summary>
        /// Serializes the resolved text, user, file path, received flag and error detail into one
        /// JSON string stored in Descricao. Like Gravar, it requires Whatsapp to be non-null.
        /// </summary>
        public void GravarErro(ParametrosEnvioMensagem mvMensagem, int codUsuarios = 0)
        {
            var mensagem = mvMensagem.ConteudoMensagem;

            if (mvMensagem.Whatsapp?.ComponentesTemplate?.Count > 0)
                mensagem = UtilsTemplate.MontaMensagem(mvMensagem.ConteudoMensagem, mvMensagem.Whatsapp.ComponentesTemplate);

            if (codUsuarios == 0)
                codUsuarios = _db.SessionUser.Cod;

            var erro = new
            {
                Mensagem = mensagem,
                Usuario = codUsuarios,
                CaminhoArquivo = mvMensagem.Whatsapp.CaminhoArquivo,
                MensagemRecebida = mvMensagem.Whatsapp.MensagemRecebida,
                Detalhe = mvMensagem.Erro
            };

            _db.TAB_MensagensProvedoresErros.Add(new TAB_MensagensProvedoresErros
            {
                Descricao = JsonHelper.SerializeObject(erro),
                Data = DateTime.Now
            });
            _db.SaveChanges();
        }
    }
}
