// Members of crm_TAB_ConfiguracoesAzureDevops that the Azure DevOps webhooks read; the map leaves
// them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    public partial class crm_TAB_ConfiguracoesAzureDevops
    {
        public string Usuario { get; set; }
        /// <summary>
        /// Kept encrypted (AesHelper).
        /// </summary>
        public string Senha { get; set; }
    }
}
