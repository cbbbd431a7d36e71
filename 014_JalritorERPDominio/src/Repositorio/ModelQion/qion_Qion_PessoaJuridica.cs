/*
 * Holds the company data of one legal entity: identification document and type, founding date,
 * headcount, CnpjPrincipal, an integration note and four money figures.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
  public class qion_Qion_PessoaJuridica
  {
   public qion_Qion_PessoaJuridica()
   { 
   }
   public String IdPessoaJuridica { get; set; }
   public Nullable<Int32> IdnGravadoErp { get; set; }
   public Nullable<DateTime> DataHoraAtualizacaoErp { get; set; }
   public Nullable<DateTime> DataHoraAtualizacaoQion { get; set; }
   public Nullable<Int32> NumeroFuncionarios { get; set; }
   public String DocumentoIdentificacao { get; set; }
   public String IdTipoIdentificacao { get; set; }
   public String ObservacaoIntegracao { get; set; }
   public Nullable<DateTime> DataFundacao { get; set; }
   public String CnpjPrincipal { get; set; }
   /// <summary>
   /// ValorFaturamento and the three capital values are separate nullable decimals with no relation
   /// enforced, so ValorCapitalSubscrito may exceed ValorCapitalIntegral here.
   /// </summary>
   public Nullable<Decimal> ValorFaturamento { get; set; }
   public Nullable<Decimal> ValorCapitalSocial { get; set; }
   public Nullable<Decimal> ValorCapitalSubscrito { get; set; }
   public Nullable<Decimal> ValorCapitalIntegral { get; set; }
   public String CodigoERP { get; set; }
  }
}
