/*
 * Maps paf_TAB_EstoqueFisco to table TAB_EstoqueFisco in schema paf, with key Cod. No relations or
 * column settings are given, so Entity Framework conventions decide the rest.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    internal class paf_TAB_EstoqueFiscoMap : EntityTypeConfiguration<paf_TAB_EstoqueFisco>
    {
        public paf_TAB_EstoqueFiscoMap()
        {
            this.ToTable("TAB_EstoqueFisco", "paf");
            this.HasKey(s => s.Cod);
        }
    }
}
