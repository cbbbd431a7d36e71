/*
 * Lists four activity origins; implicit values run 0 to 3 in declaration order.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Entidades
{
    public enum Origem
    {
        CD_AtividadesAlterarPrevisao_Modal,
        CD_AtividadesNew,
        CL_AtividadesNew,
        IntegracaoAzureDevops
    }
}
