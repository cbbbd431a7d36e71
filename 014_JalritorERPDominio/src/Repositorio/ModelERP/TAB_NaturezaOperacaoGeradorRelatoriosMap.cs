/*
 * Maps TAB_NaturezaOperacaoGeradorRelatorios to the table of the same name and makes Cod its
 * single primary key.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_NaturezaOperacaoGeradorRelatoriosMap : EntityTypeConfiguration<TAB_NaturezaOperacaoGeradorRelatorios>
    {
        public TAB_NaturezaOperacaoGeradorRelatoriosMap()
        {
            ToTable("TAB_NaturezaOperacaoGeradorRelatorios");

            HasKey(s => s.Cod);
        }
    }
}
