/*
 * Input model for saving a document-cancellation routine. It carries the scalar settings copied
 * onto the stored entity, plus the company and pre-sale status codes that the save synchronizes
 * into link rows.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.CancelamentoDocumentos.Entidades
{
    public class MV_RotinasAutomaticasCancelamentoDocumentos
    {
        /// <summary>
        /// Lists start empty; saving with an empty list leaves the routine with no linked companies
        /// or statuses.
        /// </summary>
        public MV_RotinasAutomaticasCancelamentoDocumentos()
        {
            this.CodEmpresas = new List<int>();
            this.CodPreVendaStatus = new List<int>();
        }

        public int Cod { get; set; }

        public List<int> CodEmpresas { get; set; }

        public TipoDocumento TipoDocumento { get; set; }

        public string HorarioExecucao { get; set; }

        public int TempoPermanenciaStatus { get; set; }

        public List<int> CodPreVendaStatus { get; set; }

        public int? CodMotivoCancelamento { get; set; }

        /// <summary>
        /// True makes the save update the row found by Cod; false inserts a new row and Cod is not
        /// read.
        /// </summary>
        public bool Edit { get; set; }

        public bool NaoEnviarAvisoFalha { get; set; }

        public bool EnviarEmailFalha { get; set; }

        public bool EnviarMensagemFalha { get; set; }

        public string EmailFalha { get; set; }

        public int? CodUsuariosMensagemFalha { get; set; }
    }
}
