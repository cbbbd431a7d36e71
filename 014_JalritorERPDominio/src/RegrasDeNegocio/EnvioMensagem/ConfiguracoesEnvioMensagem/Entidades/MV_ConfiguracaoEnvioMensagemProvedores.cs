/*
 * Defines two view models for message-send configuration. MV_ConfiguracaoEnvioMensagemProvedores
 * carries a provider's settings: environment and provider type, template source and texts,
 * credentials grouped by provider, and flags that choose which PDF attachments go with a note.
 * MV_ConfiguracaoEnvioMensagem ties a company, a provider configuration and a template together,
 * with its content type, an optional status, attachment flags and its de-para entries. Both are
 * plain property holders; the only computed member is the derived Finalidade text.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.DePara.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.Entidades
{
    public 	class MV_ConfiguracaoEnvioMensagemProvedores
    {
        public int Cod { get; set; }

        public TipoAmbienteProvedor TipoAmbiente { get; set; }

        public Util.TipoProvedor TipoProvedor { get; set; }

        public FonteDadosTemplate FonteDadosTemplate { get; set; }

        public string ConsultaSQLTemplate { get; set; }

        public int CodTemplatesMensagens { get; set; }

        /// <summary>
        /// This is nullable, so a provider configuration can exist without a status.
        /// </summary>
        public int? CodStatusFinalidade { get; set; }

        public string TextoNota { get; set; }

        public string TextoRomaneio { get; set; }

        public string TextoMensagem { get; set; }

        public string Usuario { get; set; }

        public string Senha { get; set; }

        #region SMS - Twilo

        public bool HabilitarEnvioSMSLongo { get; set; }

        #endregion SMS - Twilo

        #region MaytapiApi - Toqzap

        public string Token { get; set; }

        public string PhoneNumberId { get; set; }

        #endregion MaytapiApi - Toqzap

        #region Facebook - Meta

        public string AccountId { get; set; }

        public string WhatsappBusinessId { get; set; }

        public string AccessToken { get; set; }

        #endregion Facebook - Meta

        #region Gerar arquivo PDF de anexo

        public bool EnviarDanfeNota { get; set; }

        public bool EnviarBoletosNota { get; set; }

        public bool EnviarOrdemEntregaNota { get; set; }

        public bool EnviarImpressaoPersonalizada { get; set; }

        public int CodImpressaoGeradorRelatorios { get; set; }

        #endregion

    }

    public class MV_ConfiguracaoEnvioMensagem
    {
        public int Cod { get; set; }

        public int CodConfiguradorProvedores { get; set; }

        public int CodTemplatesMensagens { get; set; }

        public int CodEmpresas { get; set; }

        public string Empresas { get; set; }

        public string TextoMensagem { get; set; }

        public string ConsultaSQLTemplate { get; set; }

        public FonteDadosTemplate FonteDados { get; set; }

        public TipoConteudoMensagem TipoConteudoMensagem { get; set; }

        public int? CodStatusFinalidade { get; set; }

        /// <summary>
        /// The text is computed on each read from TipoConteudoMensagem. There is no setter, so it
        /// is never stored separately.
        /// </summary>
        public string Finalidade
        {
            get { return TipoConteudoMensagem.RetornaDescricaoDoEnumerado(true); }
        }

        public string Template { get; set; }

        public string Provedor { get; set; }


        #region Gerar arquivo PDF de anexo
        
        public bool EnviarDanfeNota { get; set; }

        public bool EnviarBoletosNota { get; set; }

        public bool EnviarOrdemEntregaNota { get; set; }

        public bool EnviarImpressaoPersonalizada { get; set; }

        /// <summary>
        /// This name is singular, unlike CodImpressaoGeradorRelatorios on the provider model.
        /// </summary>
        public int CodImpressaoGeradorRelatorio { get; set; }
        #endregion
        
        /// <summary>
        /// Nothing here creates this list, so it is null until a caller assigns it.
        /// </summary>
        public List<MV_DeParaEnvioMensagem> deParaEnvioMensagem { get; set; }
    }
}
