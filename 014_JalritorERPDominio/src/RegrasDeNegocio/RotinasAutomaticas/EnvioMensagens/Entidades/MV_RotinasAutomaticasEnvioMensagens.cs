/*
 * Carries the whole edit form of a message-sending routine into
 * GravarRotinasAutomaticasEnvioMensagens. That class copies these fields onto the stored entity
 * and turns DePara and CodNaturezasOperacoes into child rows.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioMensagens.Entidades
{
    public class MV_RotinasAutomaticasEnvioMensagens
    {
        public MV_RotinasAutomaticasEnvioMensagens()
        {
            // CodNaturezasOperacoes starts empty, so a new instance can be saved without setting
            // nature codes. DePara gets no default and must be filled before saving, because the
            // save code maps it with Select.
            CodNaturezasOperacoes = new List<int>();
        }

        public int Cod { get; set; }
        public int CodConfiguradorProvedores { get; set; }
        public int CodTemplatesMensagens { get; set; }
        public int? CodUsuariosMensagemFalha { get; set; }
        public string AssuntoEmail { get; set; }
        public byte[] Arquivo { get; set; }
        public string DescricaoArquivo { get; set; }
        public int Dias { get; set; }
        public DiaEnvio DiaEnvio { get; set; }
        public int DiasAnalise { get; set; }
        public string Descricao { get; set; }
        /// <summary>
        /// Decides whether saving loads the row by Cod and updates it, or inserts a new routine.
        /// </summary>
        public bool Edit { get; set; }
        public string ExpressaoCrontab { get; set; }
        public string EmailFalha { get; set; }
        public bool EnviarEmailFalha { get; set; }
        public bool EnviarMensagemFalha { get; set; }
        public FormaEnvioMensagens FormaEnvio { get; set; }
        public bool NaoEnviarAvisoFalha { get; set; }
        public string TextoEnvio { get; set; }
        public string TelefoneMensagemFalha { get; set; }
        public TipoRotinaEnvioMensagens TipoRotina { get; set; }
        public List<MV_RotinasAutomaticasEnvioMensagensDePara> DePara { get; set; }
        public List<int> CodNaturezasOperacoes { get; set; }
    }
}
