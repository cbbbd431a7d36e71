/*
 * Entity Framework mapping that binds the TAB_ConfiguradorGeral entity to its table, keyed by Cod.
 * It sets SQL Server column types for the date fields and the currency fields, and limits one text
 * field's length.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ConfiguradorGeralMap : EntityTypeConfiguration<TAB_ConfiguradorGeral>
    {
        public TAB_ConfiguradorGeralMap()
        {
            ToTable("TAB_ConfiguradorGeral");
            HasKey(s => s.Cod);
            // The "date" type keeps only the calendar day, so any time of day on the DateTime is
            // dropped when saved.
            Property(e => e.DataUltimaVerificacaoNCM).HasColumnType("date");
            Property(e => e.DataUltimaVerificacaoClassificacaoTributaria).HasColumnType("date");
            // Precision 19,4 matches SQL Server money, which keeps four decimal places.
            Property(e => e.PercentualDescontoMaximo).HasPrecision(19, 4).HasColumnType("money");
            Property(e => e.ValorPedidoMinimoMobile).HasPrecision(19, 4).HasColumnType("money");
            Property(e => e.ValorFretePadraoPedidos).HasPrecision(19, 4).HasColumnType("money");
            Property(e => e.ValorMinimoBoleto).HasPrecision(19, 4).HasColumnType("money");
            Property(e => e.DespesasAcessoriasClienteNFHoraInicialTurno).HasMaxLength(5);
            // Precision 5,2 allows at most 999.99.
            Property(x => x.PercentualCorrecaoPrecoVendaCustoBaseAVista).HasPrecision(5, 2);
        }
    }
}
