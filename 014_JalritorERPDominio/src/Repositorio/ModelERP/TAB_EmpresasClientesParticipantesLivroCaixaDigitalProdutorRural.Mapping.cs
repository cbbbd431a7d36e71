/*
 * Maps TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRural to its table keyed by Cod
 * and sets PercentualParticipacao to decimal(5,2). That type allows three integer digits and two
 * fractional digits, so 100.00 fits but 1000.00 does not.
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRuralMap : EntityTypeConfiguration<TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRural> {

        public TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRuralMap() {

            // Table & Column Mappings
            this.ToTable("TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRural");
            this.HasKey(s => s.Cod);

            // Properties
            this.Property(s => s.PercentualParticipacao).HasPrecision(5, 2);
        }

    }

}
