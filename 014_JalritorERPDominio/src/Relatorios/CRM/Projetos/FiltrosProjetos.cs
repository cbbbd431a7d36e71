namespace Jalritor.ERP.Dominio.Relatorios.CRM.Projetos
{
    /// <summary>
    /// Filter of the project printout: the project and whether its stages list their activities'
    /// descriptions (analytic) or not.
    /// </summary>
    public class FiltrosProjetos
    {
        public int CodProjetos { get; set; }
        public TipoAnalise Analise { get; set; }
    }
}
