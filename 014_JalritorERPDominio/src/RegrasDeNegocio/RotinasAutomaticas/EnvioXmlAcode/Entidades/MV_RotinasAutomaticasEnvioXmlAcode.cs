/*
 * Input model for saving an XML-sending routine: schedule, failure-notice settings, login data,
 * filter lists and a base date.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioXmlAcode.Entidades
{
    public sealed class MV_RotinasAutomaticasEnvioXmlAcode
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string ExpressaoCrontab { get; set; }
        public bool NaoEnviarAvisoFalha { get; set; }
        public bool EnviarEmailFalha { get; set; }
        public bool EnviarMensagemFalha { get; set; }
        public int? CodUsuariosMensagemFalha { get; set; }
        public string EmailFalha { get; set; }
        public string Login { get; set; }
        public string Senha { get; set; }
        /// <summary>
        /// These three lists are stored as comma-joined strings, so [2, 7] becomes "2,7". None of
        /// them may be null.
        /// </summary>
        public List<int> CodEmpresas { get; set; }
        public List<int> CodNaturezaOperacao { get; set; }
        public List<int> CodClientes { get; set; }
        public DateTime? DataBase { get; set; }
    }
}
