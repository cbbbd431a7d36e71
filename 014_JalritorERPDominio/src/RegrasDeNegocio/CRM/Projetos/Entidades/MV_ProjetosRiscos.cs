/*
 * Read model of a project risk, with its type name, colour and whether it has been overcome.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades
{
    public class MV_ProjetosRiscos
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string Cor { get; set; }
        public string RiscoTipo { get; set; }
        public bool RiscoSuperado { get; set; }

        /// <summary>
        /// Picks the icon class string from the overcome flag: a checked square when true, an empty
        /// square when false.
        /// </summary>
        public string RiscoSuperadoClass => RiscoSuperado ? "fa-regular fa-square-check font-20 style='color:green'" : "far fa-square font-20";
    }
}
