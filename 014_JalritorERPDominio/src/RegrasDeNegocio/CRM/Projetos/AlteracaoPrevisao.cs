using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    /// <summary>
    /// A change of the forecast date of a project (CodProjetos) or of one of its stages
    /// (CodProjetosEtapas), with who made it and why.
    /// </summary>
    public class AlteracaoPrevisao
    {
        public int CodProjetos { get; set; }
        public int CodProjetosEtapas { get; set; }
        public int CodUsuarios { get; set; }
        public string Motivo { get; set; }
        public DateTime? AntigaDataPrevisao { get; set; }
        public DateTime NovaDataPrevisao { get; set; }
    }
}
