/*
 * Maps the ICMS message table for Entity Framework and links each message to the ICMS product rows
 * and ICMS rule rows that reference it through an optional CodICMMensagem foreign key.
 */
using System.Collections.Generic;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ICMMensagem
    {
        /// <summary>
        /// Both navigation collections start empty, so children can be added to a new instance
        /// without a null check.
        /// </summary>
        public TAB_ICMMensagem()
        {
            this.TAB_ProdutosICMS = new HashSet<TAB_ProdutosICMS>();
            this.TAB_RegrasICMS = new HashSet<TAB_RegrasICMS>();
        }

        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string CodigoGiaVA { get; set; }
        public string CodigoGiaVB { get; set; }

        public virtual ICollection<TAB_ProdutosICMS> TAB_ProdutosICMS { get; set; }
        public virtual ICollection<TAB_RegrasICMS> TAB_RegrasICMS { get; set; }
    }

    class TAB_ICMMensagemMap : EntityTypeConfiguration<TAB_ICMMensagem>
    {
        public TAB_ICMMensagemMap()
        {
            ToTable("TAB_ICMMensagem");
            HasKey(s => s.Cod);

            // The optional side means a product or rule may have no message. With cascade off,
            // deleting a message does not delete the rows that point to it.
            this.HasMany(e => e.TAB_ProdutosICMS)
                .WithOptional(e => e.TAB_ICMMensagem)
                .HasForeignKey(e => e.CodICMMensagem)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_RegrasICMS)
                .WithOptional(e => e.TAB_ICMMensagem)
                .HasForeignKey(e => e.CodICMMensagem)
                .WillCascadeOnDelete(false);
        }
    }
}
