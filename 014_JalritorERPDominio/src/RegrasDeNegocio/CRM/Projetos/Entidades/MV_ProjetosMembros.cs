/*
 * Read model of a project member, with display name, role and an optional commission percentage
 * that is null when none is set.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades
{
    public class MV_ProjetosMembros
    {
        public int Cod { get; set; }
        public string Membro { get; set; }
        public string Funcao { get; set; }
        public decimal? PercentualComissao { get; set; }
    }
}
