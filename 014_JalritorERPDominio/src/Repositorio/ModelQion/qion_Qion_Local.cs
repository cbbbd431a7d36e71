/*
 * Holds one location record under the string key IdLocal, with the ERP and Qion update timestamps,
 * the address, tax registrations, commercial limits and CodigoERP. The same key and timestamp
 * block opens every other qion_Qion class shown. City, identification type and federative unit are
 * held as string ids, not as object references. Every value-type property is nullable and every
 * string defaults to null, so the empty constructor yields an object with no data set.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
  public class qion_Qion_Local
  {
   public qion_Qion_Local()
   { 
   }
   public String IdLocal { get; set; }
   /// <summary>
   /// The Idn properties are nullable ints rather than bools, so any integer can be stored, and
   /// null stands for unset.
   /// </summary>
   public Nullable<Int32> IdnGravadoErp { get; set; }
   public Nullable<DateTime> DataHoraAtualizacaoErp { get; set; }
   public Nullable<DateTime> DataHoraAtualizacaoQion { get; set; }
   public Nullable<Int32> IdnSuframa { get; set; }
   public Nullable<Int32> IdnIPI { get; set; }
   public Nullable<Int32> IdnAtivo { get; set; }
   public Nullable<Int32> IdnRequerDataEntrega { get; set; }
   public Nullable<Int32> IdnRequerNumeroPedidoCliente { get; set; }
   public String NumeroMatricula { get; set; }
   public String Bairro { get; set; }
   public String Cnpj { get; set; }
   public String Cep { get; set; }
   public String InscricaoEstadual { get; set; }
   public String Descricao { get; set; }
   public String InscricaoMunicipal { get; set; }
   public String Logradouro { get; set; }
   public String NumeroLogradouro { get; set; }
   public String DocumentoIdentificacao { get; set; }
   public String Observacao { get; set; }
   public Nullable<DateTime> DataCadastro { get; set; }
   public Nullable<DateTime> DataUltimaAtualizacao { get; set; }
   /// <summary>
   /// DiasLimiteCondPagamento is a decimal, so a fractional day count such as 7.5 is representable,
   /// and nothing here rounds it.
   /// </summary>
   public Nullable<Decimal> DiasLimiteCondPagamento { get; set; }
   public Nullable<Decimal> ValorMinimoPedido { get; set; }
   public Nullable<Decimal> PercentualContrato { get; set; }
   public String IdTipoIdentificacao { get; set; }
   public String IdCidade { get; set; }
   public String IdUnidadeFederativaFiscal { get; set; }
   public String CaixaPostal { get; set; }
   public String Complemento { get; set; }
   public String IdUsuarioGerador { get; set; }
   public String CodigoERP { get; set; }
  }
}
