/*
 * Maps qion_Qion_PessoaFisica to table Qion_PessoaFisica in schema qion with IdPessoaFisica as
 * primary key; other properties follow conventions.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
    internal class qion_Qion_PessoaFisicaMap : EntityTypeConfiguration<qion_Qion_PessoaFisica>
    {
        public qion_Qion_PessoaFisicaMap()
        {
            // Table
            ToTable("Qion_PessoaFisica", "qion");

            // Primary Key
            HasKey(k => k.IdPessoaFisica);
            
        }
    }
}
