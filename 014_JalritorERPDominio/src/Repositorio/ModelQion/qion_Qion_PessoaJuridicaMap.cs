/*
 * Maps qion_Qion_PessoaJuridica to table Qion_PessoaJuridica in schema qion, with IdPessoaJuridica
 * as primary key and other columns left to conventions.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
    internal class qion_Qion_PessoaJuridicaMap : EntityTypeConfiguration<qion_Qion_PessoaJuridica>
    {
        public qion_Qion_PessoaJuridicaMap()
        {
            // Table
            ToTable("Qion_PessoaJuridica", "qion");

            // Primary Key
            HasKey(k => k.IdPessoaJuridica);
            
        }
    }
}
