/*
 * Carries one flat object that mixes note header data, the counterparty and its location, the
 * seller, and item-level product figures. Header data covers company, issue date, number, nature
 * and the purchase, sale, return and service flags. Every property except Cod is nullable, so a
 * value that was never filled stays null rather than taking a default. The class runs no
 * calculation between the figures it holds.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.Repositorio.ModelEst
{
  public class est_TAB_Notas
  {
   public est_TAB_Notas()
   { 
   }
   public int Cod { get; set; }
   public Nullable<int> CodNotas { get; set; }
   public Nullable<bool> Tipo { get; set; }
   public string Situacao { get; set; }
   public Nullable<int> CodEmpresas { get; set; }
   /// <summary>
   /// Empresa, Natureza, Cliente, Cidade, Vendedor and Produto each sit beside their numeric code,
   /// and the class never keeps the text and the code in step.
   /// </summary>
   public string Empresa { get; set; }
   public Nullable<System.DateTime> DataEmissao { get; set; }
   public Nullable<long> NumeroNota { get; set; }
   public Nullable<int> CodNaturezaOperacao { get; set; }
   public string Natureza { get; set; }
   public Nullable<bool> VendaMercadorias { get; set; }
   public Nullable<bool> CompraMercadorias { get; set; }
   public Nullable<bool> DevolucaoNotaOrigem { get; set; }
   public Nullable<bool> AquisicaoServicos { get; set; }
   public Nullable<bool> PrestacaoServicos { get; set; }
   public Nullable<int> CodClientes { get; set; }
   public string Cliente { get; set; }
   public Nullable<int> CodCidades { get; set; }
   public string Cidade { get; set; }
   public string Estado { get; set; }
   public Nullable<int> CodVendedor { get; set; }
   public string Vendedor { get; set; }
   public Nullable<int> CodNotasItens { get; set; }
   public Nullable<int> CodProdutos { get; set; }
   public string Produto { get; set; }
   public Nullable<int> CodProdutosGrupos { get; set; }
   public string NivelGrupo { get; set; }
   public Nullable<int> CodCategorias { get; set; }
   /// <summary>
   /// Quantity, value, return value, financial discount and average cost are independent values;
   /// for example ValorDevolucao is not subtracted from Valor here.
   /// </summary>
   public Nullable<decimal> QuantidadeLiquida { get; set; }
   public Nullable<decimal> Valor { get; set; }
   public Nullable<decimal> ValorDevolucao { get; set; }
   public Nullable<decimal> ValorTotalDescontoFinanceiro { get; set; }
   public Nullable<decimal> CustoMedio { get; set; }
  }
}
