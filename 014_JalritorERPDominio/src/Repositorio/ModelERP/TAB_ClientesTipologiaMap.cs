/*
 * Maps TAB_ClientesTipologia to its table with Cod as key and links it to the cities that use it.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ClientesTipologiaMap : EntityTypeConfiguration<TAB_ClientesTipologia>
    {
        public TAB_ClientesTipologiaMap()
        {
            ToTable("TAB_ClientesTipologia");
            this.HasKey(s => s.Cod);
            // Cities refer to a tipologia through the nullable CodTipologia, and deleting a
            // tipologia does not cascade to TAB_Cidades.
            this.HasMany(e => e.TAB_Cidades).WithOptional(e => e.TAB_ClientesTipologia).HasForeignKey(e => e.CodTipologia).WillCascadeOnDelete(false);
        }
    }
}
