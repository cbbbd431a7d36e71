/*
 * Maps TAB_NaturezaOperacaoGraos to its same-named table, setting Cod as the primary key and
 * leaving the other columns to conventions.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel.DataAnnotations.Schema;

    internal class TAB_NaturezaOperacaoGraosMap : EntityTypeConfiguration<TAB_NaturezaOperacaoGraos>
    {
        public TAB_NaturezaOperacaoGraosMap()
        {
            this.ToTable("TAB_NaturezaOperacaoGraos");
            this.HasKey(s => s.Cod);

        }
    }
}
