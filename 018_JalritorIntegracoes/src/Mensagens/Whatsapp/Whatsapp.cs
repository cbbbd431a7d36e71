/*
 * Holds the WhatsApp account parameters and exposes each operation as a method that builds a fresh
 * helper from Funcionalidades with those same parameters and calls it once. No state passes
 * between calls except _parametros, so one object can serve many messages. Results and failures
 * are whatever the helper returns or throws.
 */
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp.Funcionalidades;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Mensagens.Whatsapp
{
    /// <summary>
    /// Entry point for the WhatsApp operations: each call hands on to its class in Funcionalidades.
    /// </summary>
    public class Whatsapp
    {
        /// <summary>
        /// Set once by the constructor and handed to every helper, so using another account means
        /// building another Whatsapp.
        /// </summary>
        private readonly ParametrosWhatsapp _parametros;

        public Whatsapp(ParametrosWhatsapp parametros)
        {
            _parametros = parametros;
        }

        public void EnviarMensagem(ParametrosEnvioMensagem envioMensagem) => new Funcionalidades.EnviarMensagem(_parametros).Enviar(envioMensagem);

        public void EnviarMensagemImagem(ParametrosEnvioMensagem envioMensagem) => new Funcionalidades.EnvioMensagem.Imagem(_parametros).Enviar(envioMensagem);

        public void EnviarMensagemDocumento(ParametrosEnvioMensagem envioMensagem) => new Funcionalidades.EnvioMensagem.Documento(_parametros).Enviar(envioMensagem);

        public void EnviarRespostaPadrao(ParametrosEnvioMensagem envioMensagem) => new RespostaPadrao(_parametros).Enviar(envioMensagem);

        /// <summary>
        /// Returns the string the helper produces for the saved media.
        /// </summary>
        public string SalvarMidia(MV_SalvarMidia dados) => new Funcionalidades.SalvarMidia(_parametros).Salvar(dados);

        public MV_RetornoCriacaoTemplate CriarTemplateMensagem(MV_CriarEditarTemplate parametros) => new CriarTemplate(_parametros).Criar(parametros);

        public MV_RetornoCriacaoTemplate EditarTemplateMensagem(MV_CriarEditarTemplate parametros) => new EditarTemplate(_parametros).Editar(parametros);

        public void ExcluirTemplate(MV_ExcluirTemplate dados) => new Funcionalidades.ExcluirTemplate(_parametros).Excluir(dados);

        public bool TestarComunicacao() => new Funcionalidades.TestarComunicacao(_parametros).Testar();

        public List<MV_CriarTemplateWhatsapp> ConsultarTemplates() => new Funcionalidades.ConsultarTemplates(_parametros).Consultar();
    }
}
