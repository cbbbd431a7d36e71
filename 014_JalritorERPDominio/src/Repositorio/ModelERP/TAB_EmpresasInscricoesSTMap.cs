/*
 * Maps the TAB_EmpresasInscricoesST entity to the table of the same name, keyed by Cod.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_EmpresasInscricoesSTMap : EntityTypeConfiguration<TAB_EmpresasInscricoesST>
    {
        public TAB_EmpresasInscricoesSTMap()
        {
            ToTable("TAB_EmpresasInscricoesST");
            HasKey(s => s.Cod);
        }
    }
}
