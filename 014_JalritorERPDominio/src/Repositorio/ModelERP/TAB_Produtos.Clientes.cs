// Members of TAB_Produtos that the product importer (RegrasDeNegocio/ImportadorDados/Produtos) writes;
// the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Produtos
    {
        /// <summary>
        /// The service's item of the LC 116 list (services only).
        /// </summary>
        public string ListServLC116 { get; set; }
        public bool? RegistradoAnvisa { get; set; }
        public string CodigoContribuicaoSocial { get; set; }
        /// <summary>
        /// The PIS and COFINS situation codes of a purchase, and the credit's type, revenue nature and
        /// calculation base (EFD Contribuições codes, kept as text).
        /// </summary>
        public string CSTPisEntrada { get; set; }
        public string CSTCofinsEntrada { get; set; }
        public string CodTipoCreditoPisCofins { get; set; }
        public string NaturezaReceitaPisCofins { get; set; }
        public string BaseCalculoCreditoPisCofins { get; set; }
    }
}
