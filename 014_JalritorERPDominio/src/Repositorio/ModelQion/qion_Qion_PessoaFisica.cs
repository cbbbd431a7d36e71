/*
 * Holds the personal data of one individual. It covers Cpf, identity document and type, parents'
 * names, sex, the birth date in parts, work and income, and string ids for nationality, schooling,
 * marital status and birth city.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
  public class qion_Qion_PessoaFisica
  {
   public qion_Qion_PessoaFisica()
   { 
   }
   public String IdPessoaFisica { get; set; }
   public Nullable<Int32> IdnGravadoErp { get; set; }
   public Nullable<DateTime> DataHoraAtualizacaoErp { get; set; }
   public Nullable<DateTime> DataHoraAtualizacaoQion { get; set; }
   public Nullable<Int32> NumeroDependentes { get; set; }
   public Nullable<DateTime> DataAdmissaoTrabalho { get; set; }
   public Nullable<Decimal> RendaMensal { get; set; }
   public String LocalTrabalho { get; set; }
   public String Profissao { get; set; }
   public String NomePai { get; set; }
   public String NomeMae { get; set; }
   public String SglSexo { get; set; }
   public String Cpf { get; set; }
   /// <summary>
   /// The birth date is split into three nullable ints, so a partial date such as day 5, month 3
   /// with no year can be stored. Nothing checks ranges, so day 31 of month 2 passes.
   /// </summary>
   public Nullable<Int32> DiaNascimento { get; set; }
   public Nullable<Int32> MesNascimento { get; set; }
   public Nullable<Int32> AnoNascimento { get; set; }
   public String DocumentoIdentificacao { get; set; }
   public String IdTipoIdentificacao { get; set; }
   public String IdPaisNacionalidade { get; set; }
   public String IdEscolaridade { get; set; }
   public String IdEstadoCivil { get; set; }
   public String IdCidadeNascimento { get; set; }
   public String CodigoERP { get; set; }
  }
}
