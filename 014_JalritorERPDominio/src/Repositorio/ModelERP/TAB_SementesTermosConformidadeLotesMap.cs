/*
 * Entity Framework mapping that binds TAB_SementesTermosConformidadeLotes to its same-named table
 * with Cod as key. Its link to the parent term is configured from the term's side.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_SementesTermosConformidadeLotesMap : EntityTypeConfiguration<TAB_SementesTermosConformidadeLotes>
    {
        public TAB_SementesTermosConformidadeLotesMap()
        {
            ToTable("TAB_SementesTermosConformidadeLotes");
            HasKey(s => s.Cod);
        }
    }
}
