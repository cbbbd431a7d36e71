/*
 * Maps the TAB_Mensagens entity to the table of the same name, with Cod as its key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_MensagensMap : EntityTypeConfiguration<TAB_Mensagens>
    {
        public TAB_MensagensMap()
        {
            ToTable("TAB_Mensagens");
            this.HasKey(s => s.Cod);
        }
    }
}
