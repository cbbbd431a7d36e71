/*
 * Maps the TAB_NotasArquivos entity to the table of the same name, keyed by Cod.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_NotasArquivosMap : EntityTypeConfiguration<TAB_NotasArquivos>
    {

        public TAB_NotasArquivosMap()
        {
            ToTable("TAB_NotasArquivos");

            HasKey(s => s.Cod);
        }
    }

}
