/*
 * Maps the agronomic prescription header for Entity Framework. The header has an identity key,
 * optional links to company, client, client registration and ART, and two child sets:
 * recommendation lines and attached files. Both children require a parent through
 * CodReceitaAgronomica, and neither relationship cascades on delete.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ReceitaAgronomica
    {
        /// <summary>
        /// The empty collections let callers add recommendations and files to a new prescription
        /// before it is saved.
        /// </summary>
        public TAB_ReceitaAgronomica()
        {
            this.TAB_ReceitaAgronomicaRecomendacoes = new HashSet<TAB_ReceitaAgronomicaRecomendacoes>();
            this.TAB_ReceitaAgronomicaArquivos = new HashSet<TAB_ReceitaAgronomicaArquivos>();
        }

        /// <summary>
        /// The database assigns Cod on insert, so a value set before saving is not sent.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public Nullable<int> CodEmpresas { get; set; }
        public Nullable<int> CodClientes { get; set; }
        public Nullable<int> CodClientesInscricoes { get; set; }
        public Nullable<int> CodArt { get; set; }
        public string NumeroReceita { get; set; }
        public string NumeroArt { get; set; }
        public Nullable<DateTime> DataEmissao { get; set; }
        public string LatitudeLocaisAplicacao { get; set; }
        public string LongitudeLocaisAplicacao { get; set; }
        
        public virtual ICollection<TAB_ReceitaAgronomicaRecomendacoes> TAB_ReceitaAgronomicaRecomendacoes { get; set; }
        public virtual ICollection<TAB_ReceitaAgronomicaArquivos> TAB_ReceitaAgronomicaArquivos { get; set; }
    }

    class TAB_ReceitaAgronomicaMap : EntityTypeConfiguration<TAB_ReceitaAgronomica>
    {
        public TAB_ReceitaAgronomicaMap()
        {
            ToTable("TAB_ReceitaAgronomica");
            HasKey(s => s.Cod);

            // WithRequired means each recommendation or file must point to a prescription. With
            // cascade off, deleting a prescription does not remove its recommendations or files.
            this.HasMany(e => e.TAB_ReceitaAgronomicaRecomendacoes)
                .WithRequired(e => e.TAB_ReceitaAgronomica)
                .HasForeignKey(e => e.CodReceitaAgronomica)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ReceitaAgronomicaArquivos)
                .WithRequired(e => e.TAB_ReceitaAgronomica)
                .HasForeignKey(e => e.CodReceitaAgronomica)
                .WillCascadeOnDelete(false);
        }
    }
}
