/*
 * Maps TAB_EmpresasAutorizadosDownloadDocumentosEletronicos to the table of the same name with Cod
 * as its single-column primary key. All other columns follow Entity Framework's default
 * conventions.
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_EmpresasAutorizadosDownloadDocumentosEletronicosMap : EntityTypeConfiguration<TAB_EmpresasAutorizadosDownloadDocumentosEletronicos> {

        public TAB_EmpresasAutorizadosDownloadDocumentosEletronicosMap() {

            // Table & Column Mappings
            this.ToTable("TAB_EmpresasAutorizadosDownloadDocumentosEletronicos");
            this.HasKey(s => s.Cod);
        }

    }

}
