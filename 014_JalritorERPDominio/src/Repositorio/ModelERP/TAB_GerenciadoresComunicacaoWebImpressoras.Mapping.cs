/*
 * Maps TAB_GerenciadoresComunicacaoWebImpressoras to its table with Cod as the primary key. Its
 * required link to TAB_GerenciadoresComunicacaoWeb is configured from the principal side.
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_GerenciadoresComunicacaoWebImpressorasMap : EntityTypeConfiguration<TAB_GerenciadoresComunicacaoWebImpressoras> {

        public TAB_GerenciadoresComunicacaoWebImpressorasMap() {

            // Table & Column Mappings
            this.ToTable("TAB_GerenciadoresComunicacaoWebImpressoras");
            this.HasKey(s => s.Cod);
        }

    }

}
