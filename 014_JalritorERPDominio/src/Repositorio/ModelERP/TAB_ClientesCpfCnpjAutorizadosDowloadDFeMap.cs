/*
 * Maps the TAB_ClientesCpfCnpjAutorizadosDowloadDFe entity to the table with the identical name,
 * with Cod as the primary key and conventions for everything else.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ClientesCpfCnpjAutorizadosDowloadDFeMap : EntityTypeConfiguration<TAB_ClientesCpfCnpjAutorizadosDowloadDFe>
    {
        public TAB_ClientesCpfCnpjAutorizadosDowloadDFeMap()
        {
            // table / schema mapping
            this.ToTable("TAB_ClientesCpfCnpjAutorizadosDowloadDFe");
            this.HasKey(s => s.Cod);
        }
    }
}
