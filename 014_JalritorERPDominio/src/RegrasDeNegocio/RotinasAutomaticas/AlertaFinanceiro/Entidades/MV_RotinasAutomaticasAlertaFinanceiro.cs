/*
 * Holds the editable settings of one financial alert routine as passed to
 * GravarRotinasAutomaticasAlertaFinanceiro.Gravar, which copies them onto the database entity.
 * These cover the schedule, analysis rules, delivery options, failure notices, linked companies
 * and title situations, and the de-para tag mappings.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro.Entidades
{
    public class MV_RotinasAutomaticasAlertaFinanceiro
    {
        /// <summary>
        /// Only ListaCodEmpresas is initialised here. CodEmpresas, CodFinanceiroTitulosSituacao and
        /// DePara start as null, and Gravar fails on any of the three when null, so a caller must
        /// set them before saving.
        /// </summary>
        public MV_RotinasAutomaticasAlertaFinanceiro()
        {
            this.ListaCodEmpresas = new List<int>();
        }

        public int Cod { get; set; }
        public List<int> CodEmpresas { get; set; }
        public int CodTemplatesMensagens { get; set; }
        public int DiasAlerta { get; set; }
        public TipoAnaliseAlertaFinanceiro TipoAnalise { get; set; }
        /// <summary>
        /// Gravar compares this as a plain string with the stored value to decide whether the job
        /// scheduled for the old time is removed.
        /// </summary>
        public string HorarioEnvio { get; set; }
        public TipoAnaliseDataAlertaFinanceiro TipoAnaliseData { get; set; }
        public List<int> CodFinanceiroTitulosSituacao { get; set; }
        public string Descricao { get; set; }
        public bool EnviarCopiaBoletos { get; set; }
        public bool EnviarOrdemEntrega { get; set; }
        public bool? EnviarCopiaNf { get; set; }
        public bool GravarHistoricoCobrancaTitulo { get; set; }
        public string AssuntoEmail { get; set; }
        public string TextoEnvio { get; set; }
        public bool NaoEnviarAvisoFalha { get; set; }
        public bool EnviarEmailFalha { get; set; }
        public bool EnviarMensagemFalha { get; set; }
        public string EmailFalha { get; set; }
        public int? CodUsuariosMensagemFalha { get; set; }
        /// <summary>
        /// Chooses the path in Gravar: true loads the existing row by Cod and updates it, while
        /// false inserts a new row.
        /// </summary>
        public bool Edit { get; set; }
        public TipoFiltroBoleto TipoFiltroBoleto { get; set; }
        public FormaEnvioAlertaFinanceiro FormaEnvio { get; set; }
        public int CodConfiguradorProvedores { get; set; }
        public string TelefoneMensagemFalha { get; set; }
        public List<MV_RotinasAutomaticasAlertaFinanceiroDePara> DePara { get; set; }
        public List<int> ListaCodEmpresas { get; set; }
    }
}
