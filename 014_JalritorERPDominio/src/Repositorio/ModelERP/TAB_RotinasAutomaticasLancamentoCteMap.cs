/*
 * Maps TAB_RotinasAutomaticasLancamentoCte to the table of the same name, using Cod as the primary
 * key.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_RotinasAutomaticasLancamentoCteMap : EntityTypeConfiguration<TAB_RotinasAutomaticasLancamentoCte>
    {

        public TAB_RotinasAutomaticasLancamentoCteMap()
        {
            ToTable("TAB_RotinasAutomaticasLancamentoCte");

            HasKey(s => s.Cod);
        }
    }

}
