/*
 * Maps TAB_FinanceiroTitulosCobrancasRetornos to its table by Cod. It gives all nine monetary
 * fields the same decimal size and sets an explicit maximum length on seven text fields.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FinanceiroTitulosCobrancasRetornosMap : EntityTypeConfiguration<TAB_FinanceiroTitulosCobrancasRetornos>
    {
        public TAB_FinanceiroTitulosCobrancasRetornosMap()
        {
            // table / schema mapping
            this.ToTable("TAB_FinanceiroTitulosCobrancasRetornos");
            this.HasKey(s => s.Cod);
            // Every amount here is decimal(15,4): up to 11 digits before the point and 4 after,
            // for example 12345678901.1234. Values such as Juros, Multa and Desconto therefore
            // share the scale of Valor.
            this.Property(e => e.Valor).HasPrecision(15, 4);
            this.Property(e => e.ValorPago).HasPrecision(15, 4);
            this.Property(e => e.ValorRecebido).HasPrecision(15, 4);
            this.Property(e => e.ValorRecebidoTitulo).HasPrecision(15, 4);
            this.Property(e => e.ValorTitulo).HasPrecision(15, 4);
            this.Property(e => e.Juros).HasPrecision(15, 4);
            this.Property(e => e.Multa).HasPrecision(15, 4);
            this.Property(e => e.Desconto).HasPrecision(15, 4);
            this.Property(e => e.ValorTarifa).HasPrecision(15, 4);
            // Each string column gets an explicit maximum length, for example 120 characters for
            // Cliente and 20 for Numero and NossoNumero.
            this.Property(e => e.Cliente).HasMaxLength(120);
            // Both occurrence codes, the return code and the reason code, share a limit of 10
            // characters.
            this.Property(e => e.OcorrenciaCodigoRetorno).HasMaxLength(10);
            this.Property(e => e.OcorrenciaCodigoMotivo).HasMaxLength(10);
            this.Property(e => e.Numero).HasMaxLength(20);
            this.Property(e => e.IDTransacaoPix).HasMaxLength(100);
            this.Property(e => e.TipoRetorno).HasMaxLength(200);
            this.Property(e => e.NossoNumero).HasMaxLength(20);

        }
    }
}
