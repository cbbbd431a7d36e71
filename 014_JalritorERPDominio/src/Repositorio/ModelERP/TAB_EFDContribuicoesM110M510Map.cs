/*
 * Maps the M110/M510 adjustment entity to its table, keyed on Cod, with a money amount and three
 * length-limited text columns.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_EFDContribuicoesM110M510Map : EntityTypeConfiguration<TAB_EFDContribuicoesM110M510>
    {
        public TAB_EFDContribuicoesM110M510Map() : base()
        {

            ToTable("TAB_EFDContribuicoesM110M510");
            HasKey(s => s.Cod);

            Property(s => s.Valor).HasPrecision(15, 2).HasColumnType("money");

            // A NumeroDocumento of 21 characters does not fit the 20 set here.
            Property(s => s.NumeroDocumento).HasMaxLength(20);

            Property(s => s.DescricaoAjuste).HasMaxLength(50);

            Property(s => s.CodigoAjuste).HasMaxLength(2);
        }

    }


}
