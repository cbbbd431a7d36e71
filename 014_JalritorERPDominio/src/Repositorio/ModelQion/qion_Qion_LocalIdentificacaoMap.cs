/*
 * Maps qion_Qion_LocalIdentificacao to table Qion_LocalIdentificacao in schema qion, setting
 * IdLocalIdentificacao as the key explicitly; other properties use conventions.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
    internal class qion_Qion_LocalIdentificacaoMap : EntityTypeConfiguration<qion_Qion_LocalIdentificacao>
    {
        public qion_Qion_LocalIdentificacaoMap()
        {
            // Table
            ToTable("Qion_LocalIdentificacao", "qion");

            // Primary Key
            HasKey(k => k.IdLocalIdentificacao);
            
        }
    }
}
