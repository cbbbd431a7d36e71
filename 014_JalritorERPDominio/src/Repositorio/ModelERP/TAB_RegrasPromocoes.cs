/*
 * Entity Framework 6 entity for a promotion rule, plus its fluent mapping. The scalar criteria
 * (product, group, brand, price type, dates, quantities, discounts, term) are all nullable, so a
 * rule may leave any of them unset. The nested map class sets the table, the key and the decimal
 * precision. It also wires eight one-to-many relations in which item and link tables point back to
 * a rule through a nullable key. The constructor gives every collection an empty set, so a new
 * rule can gather children before it is saved.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

using Evvavex.Cryptography;
using System.Data.Entity.Spatial;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Collections.Concurrent;
using Evvavex.RegrasPromocoes;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
#nullable enable
    // TAB_RegrasPromocoes
    public class TAB_RegrasPromocoes
    {

        /// <summary>
        /// Identity means the database assigns Cod on insert and Entity Framework reads it back
        /// after SaveChanges, so any value set beforehand is not stored.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; } // Cod (Primary key)

        public bool? Ativo { get; set; } // Ativo

        public int? CodProdutos { get; set; } // CodProdutos

        public int? CodProdutosGrupos { get; set; } // CodProdutosGrupos

        public DateTime? DataInicial { get; set; } // DataInicial

        public DateTime? DataFinal { get; set; } // DataFinal

        public DateTime? DataUltimaAlteracao { get; set; } // DataUltimaAlteracao

        /// <summary>
        /// The map below stores this with precision 9 and scale 6, which leaves three integer
        /// digits; for example, 12.5 is kept as 12.500000.
        /// </summary>
        public decimal? PercentualDescontoUnitario { get; set; } // PercentualDescontoUnitario

        public decimal? QuantidadeMinima { get; set; } // QuantidadeMinima

        public int? QuantidadeItensPromocionais { get; set; } // QuantidadeItensPromocionais

        public decimal? ValorDescontoUnitario { get; set; } // ValorDescontoUnitario

        public int? PrazoMaximo { get; set; } // PrazoMaximo

        public bool? ConsiderarRegraPorProduto { get; set; } // ConsiderarRegraPorProduto

        public int? CodProdutosMarcas { get; set; } // CodProdutosMarcas

        public int? CodProdutosPrecosTipos { get; set; } // CodProdutosPrecosTipos
        // Foreign keys

        public virtual TAB_Produtos? TAB_Produtos { get; set; } // FK_TAB_RegrasPromocoes_TAB_Produtos

        public virtual TAB_ProdutosGrupos? TAB_ProdutosGrupos { get; set; } // FK_TAB_RegrasPromocoes_TAB_ProdutosGrupos

        public virtual TAB_ProdutosMarcas? TAB_ProdutosMarcas { get; set; } // FK_TAB_RegrasPromocoes_TAB_ProdutosMarcas

        public virtual TAB_ProdutosPrecosTipos? TAB_ProdutosPrecosTipos { get; set; } // FK_TAB_RegrasPromocoes_TAB_ProdutosPrecosTipos

        public virtual ICollection<TAB_NotasItens> TAB_NotasItens { get; set; } // TAB_NotasItens.FK_TAB_NotasItens_TAB_RegrasPromocoes

        public virtual ICollection<TAB_OrdensServicosNewProdutos> TAB_OrdensServicosNewProdutos { get; set; } // TAB_OrdensServicosNewProdutos.FK_TAB_OrdensServicosNewProdutos_TAB_RegrasPromocoes

        /// <summary>
        /// Second relation from the same item type, using that type's ItemSemSaldo key; it needs
        /// its own collection so Entity Framework keeps the two foreign keys apart.
        /// </summary>
        public virtual ICollection<TAB_OrdensServicosNewProdutos> TAB_OrdensServicosNewProdutos_ItemSemSaldo { get; set; } // TAB_OrdensServicosNewProdutos.FK_TAB_OrdensServicosNewProdutos_TAB_RegrasPromocoes1

        public virtual ICollection<TAB_PedidosItens> TAB_PedidosItens { get; set; } // TAB_PedidosItens.FK_TAB_PedidosItens_TAB_RegrasPromocoes

        public virtual ICollection<TAB_PedidosItens> TAB_PedidosItens_ItemSemSaldo { get; set; } // TAB_PedidosItens.FK_TAB_PedidosItens_TAB_RegrasPromocoes1

        public virtual ICollection<TAB_PreVendaItens> TAB_PreVendaItens { get; set; } // TAB_PreVendaItens.FK_TAB_PreVendaItens_TAB_RegrasPromocoes

        public virtual ICollection<TAB_PreVendaItens> TAB_PreVendaItens_ItemSemSaldo { get; set; } // TAB_PreVendaItens.FK_TAB_PreVendaItens_TAB_RegrasPromocoes1

        public virtual ICollection<TAB_RegrasPromocoesEmpresas> TAB_RegrasPromocoesEmpresas { get; set; } // TAB_RegrasPromocoesEmpresas.FK_TAB_RegrasPromocoesEmpresas_TAB_RegrasPromoçoes
       

        /// <summary>
        /// Starting each collection as an empty HashSet keeps it non-null on a new rule, so
        /// children can be added before the rule is saved or loaded.
        /// </summary>
        public TAB_RegrasPromocoes()
        {
            TAB_NotasItens = new HashSet<TAB_NotasItens>();
            TAB_OrdensServicosNewProdutos = new HashSet<TAB_OrdensServicosNewProdutos>();
            TAB_OrdensServicosNewProdutos_ItemSemSaldo = new HashSet<TAB_OrdensServicosNewProdutos>();
            TAB_PedidosItens = new HashSet<TAB_PedidosItens>();
            TAB_PedidosItens_ItemSemSaldo = new HashSet<TAB_PedidosItens>();
            TAB_PreVendaItens = new HashSet<TAB_PreVendaItens>();
            TAB_PreVendaItens_ItemSemSaldo = new HashSet<TAB_PreVendaItens>();
            TAB_RegrasPromocoesEmpresas = new HashSet<TAB_RegrasPromocoesEmpresas>();
        }

        /// <summary>
        /// Fluent configuration that takes effect only once it is added to the model builder's
        /// configurations; where its settings overlap data annotations, its settings win.
        /// </summary>
        internal class TAB_RegrasPromocoesMap : EntityTypeConfiguration<TAB_RegrasPromocoes>
        {
            public TAB_RegrasPromocoesMap()
            {
                ToTable(@"TAB_RegrasPromocoes");
                // The key is set explicitly because the name Cod does not match the Id or
                // TypeNameId convention that Entity Framework uses to find keys.
                HasKey(s => s.Cod);

                Property(s => s.PercentualDescontoUnitario).HasPrecision(9, 6);
                // Precision 19 with scale 4 allows up to 15 integer digits and four decimals; for
                // example, 3.5 is stored as 3.5000.
                Property(s => s.QuantidadeMinima).HasPrecision(19, 4);
                Property(s => s.ValorDescontoUnitario).HasPrecision(19, 4);
                

                // WithOptional makes the item's CodRegrasPromocoes nullable, so an item may exist
                // without a rule; WillCascadeOnDelete(false) stops the deletion of a rule from
                // deleting the items that still reference it.
                HasMany(e => e.TAB_NotasItens).WithOptional(e => e.TAB_RegrasPromocoes).HasForeignKey(e => e.CodRegrasPromocoes).WillCascadeOnDelete(false);
                HasMany(e => e.TAB_OrdensServicosNewProdutos).WithOptional(e => e.TAB_RegrasPromocoes).HasForeignKey(e => e.CodRegrasPromocoes).WillCascadeOnDelete(false);
                // Pairs the ItemSemSaldo collection with the ItemSemSaldo navigation and key on
                // the item; swapping either side would join rows through the wrong column.
                HasMany(e => e.TAB_OrdensServicosNewProdutos_ItemSemSaldo).WithOptional(e => e.TAB_RegrasPromocoes_ItemSemSaldo).HasForeignKey(e => e.CodRegrasPromocoesItemSemSaldo).WillCascadeOnDelete(false);
                HasMany(e => e.TAB_PedidosItens).WithOptional(e => e.TAB_RegrasPromocoes).HasForeignKey(e => e.CodRegrasPromocoes).WillCascadeOnDelete(false);
                HasMany(e => e.TAB_PedidosItens_ItemSemSaldo).WithOptional(e => e.TAB_RegrasPromocoes_ItemSemSaldo).HasForeignKey(e => e.CodRegrasPromocoesItemSemSaldo).WillCascadeOnDelete(false);
                HasMany(e => e.TAB_PreVendaItens).WithOptional(e => e.TAB_RegrasPromocoes).HasForeignKey(e => e.CodRegrasPromocoes).WillCascadeOnDelete(false);
                HasMany(e => e.TAB_PreVendaItens_ItemSemSaldo).WithOptional(e => e.TAB_RegrasPromocoes_ItemSemSaldo).HasForeignKey(e => e.CodRegrasPromocoesItemSemSaldo).WillCascadeOnDelete(false);
                HasMany(e => e.TAB_RegrasPromocoesEmpresas).WithOptional(e => e.TAB_RegrasPromocoes).HasForeignKey(e => e.CodRegrasPromocoes).WillCascadeOnDelete(false);
               
            }
        }
    }
}
