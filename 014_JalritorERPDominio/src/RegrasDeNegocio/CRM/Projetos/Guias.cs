/*
 * Lists nine project tabs with implicit values 0 to 8, so reordering members renumbers them.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public enum Guias
    {
        Projeto,
        Requisitos,
        Etapas,
        Membros,
        Recursos,
        Arquivos,
        Noticias,
        Riscos,
        Agenda,

    }
}
