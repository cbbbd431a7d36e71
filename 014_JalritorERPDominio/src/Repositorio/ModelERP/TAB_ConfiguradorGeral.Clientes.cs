// Members of TAB_ConfiguradorGeral that the customer rules and the customer importer read, written
// from those users; the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeral
    {
        /// <summary>
        /// Whether another customer may hold the same CPF/CNPJ.
        /// </summary>
        public bool? PermiteCadastrarCNPJIEDuplicados { get; set; }

        /// <summary>
        /// Whether a customer needs a phone (the setting the mobile app also reads).
        /// </summary>
        public bool? ObrigarClienteTelefone { get; set; }
    }
}
