/*
 * Entity Framework mapping that binds TAB_ContratosArquivos to the same-named table with Cod as
 * primary key, using conventions for everything else.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ContratosArquivosMap : EntityTypeConfiguration<TAB_ContratosArquivos>
    {
        public TAB_ContratosArquivosMap()
        {
            ToTable("TAB_ContratosArquivos");
            HasKey(s => s.Cod);
        }
    }
}
