// Members of TAB_Notas that the mobile API's invoices and the PDV (Calterio) API's fiscal files read;
// the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Notas
    {
        /// <summary>
        /// The document's model: "55" NF-e, "65" NFC-e, "NFS" service invoice...
        /// </summary>
        public string Modelo { get; set; }
        public int? CodVendedor { get; set; }
        public string NFeProtocoloEnvio { get; set; }
        /// <summary>
        /// The tax ID (CPF/CNPJ) the consumer gave on a consumer invoice.
        /// </summary>
        public string CNPJCPFCliente { get; set; }
    }
}
