/*
 * Serializable report row describing one note's transport movement: filter keys, note and freight
 * fields, and the address parts of the pickup place, company, delivery place and client. Most
 * members are plain auto-properties filled by the caller, and a few getters derive values from
 * them. ValorFrete turns Quantidade and the per-tonne rate into a rounded freight value.
 * DescricaoTransportador replaces the stored description with a fixed label when the carrier code
 * is zero. LocalRetirada and LocalEntrega each format one address line, falling back to the
 * company or client address when the specific place has no name.
 */
using System;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Relatorios.Notas.RelacaoNotas.ModelView
{
  /// <summary>
  /// Classe ModelView que tera as informaçoes do tipo MovimentoTransportador
  /// </summary>
  [Serializable]
  public class MV_MovimentoTransportador
  {
    /// <summary>
    /// Variável criada para tratar sem cadastro
    /// </summary>
    private string descricaoTransportador;
    #region Filtragens
    /// <summary>
    /// Filter keys carried with each row; none of the derived getters read them.
    /// </summary>
    public int CodEmpresas
    {
      get;
      set;
    }

    public int CodClientes
    {
      get;
      set;
    }

    /// <summary>
    /// Nullable, unlike the company and client keys, so a row can lack a user or seller.
    /// </summary>
    public int? CodUsuarios
    {
      get;
      set;
    }
    public int? CodVendedores
    {
      get;
      set;
    }
    public int CodNaturezaOperacao
    {
      get;
      set;
    }
    #endregion
    #region Campos
    public Int64 NumeroNota
    {
      get;
      set;
    }
    public DateTime DataEmissao
    {
      get;
      set;
    }
    public string Serie
    {
      get;
      set;
    }
    public Boolean? Tipo
    {
      get;
      set;
    }
    public string Situacao
    {
      get;
      set;
    }
    public string Placa
    {
      get;
      set;
    }
    public decimal Quantidade
    {
      get;
      set;
    }
    public decimal FreteTonelada
    {
      get;
      set;
    }
    /// <summary>
    /// Divides Quantidade by 1000 and multiplies by FreteTonelada, then rounds to two places
    /// through the Round extension; for example 25500 at 40.00 gives 25.5 × 40 = 1020.00. A zero or
    /// negative rate returns 0 instead of computing.
    /// </summary>
    public decimal ValorFrete
    {
      get
      {
        decimal resultado = 0;
        if (FreteTonelada > 0)
        {
          resultado = (Quantidade / 1000 * FreteTonelada).Round(2);
        }
        return resultado;
      }
    }
    /// <summary>
    /// Compared to zero through the Int() extension by DescricaoTransportador.
    /// </summary>
    public int? CodTransportadores
    {
      get;
      set;
    }
    /// <summary>
    /// Caso o transportador seja 0, coloca a descrição "Transporte Sem Cadastro"
    /// </summary>
    public string DescricaoTransportador
    {
      get
      {
        // The fixed label wins over any stored description while the code is zero; the setter
        // still keeps the value, so it shows again once a non-zero code is set.
        if (CodTransportadores.Int() == 0)
          return "Transporte Sem Cadastro";
        return this.descricaoTransportador;
      }
      set
      {
        this.descricaoTransportador = value;
      }
    }
    #endregion
    #region CamposAdicionais
    /// <summary>
    /// Not consulted by LocalRetirada, which chooses its source by NomeLocalRetirada alone.
    /// </summary>
    public int CodClientesEnderecosRetirada
    {
      get;
      set;
    }
    public string NomeLocalRetirada
    {
      get;
      set;
    }
    public string CNPJCPFLocalRetirada
    {
      get;
      set;
    }
    public string EnderecoLocalRetirada
    {
      get;
      set;
    }
    public string EnderecoNumeroLocalRetirada
    {
      get;
      set;
    }
    public string EnderecoComplementoLocalRetirada
    {
      get;
      set;
    }
    public string BairroLocalRetirada
    {
      get;
      set;
    }
    public string CidadeLocalRetirada
    {
      get;
      set;
    }
    public string EstadoLocalRetirada
    {
      get;
      set;
    }
    public string CEPLocalRetirada
    {
      get;
      set;
    }
    /// <summary>
    /// Company address parts, used by LocalRetirada only when NomeLocalRetirada is null or empty.
    /// </summary>
    public string NomeEmpresa
    {
      get;
      set;
    }
    public string CNPJEmpresa
    {
      get;
      set;
    }
    public string EnderecoEmpresa
    {
      get;
      set;
    }
    public string EnderecoNumeroEmpresa
    {
      get;
      set;
    }
    public string EnderecoComplementoEmpresa
    {
      get;
      set;
    }
    public string BairroEmpresa
    {
      get;
      set;
    }
    public string CidadeEmpresa
    {
      get;
      set;
    }
    public string EstadoEmpresa
    {
      get;
      set;
    }
    public string CEPEmpresa
    {
      get;
      set;
    }
    /// <summary>
    /// Not consulted by LocalEntrega, which chooses its source by NomeLocalEntrega alone.
    /// </summary>
    public int CodClientesEnderecosEntrega
    {
      get;
      set;
    }
    public string NomeLocalEntrega
    {
      get;
      set;
    }
    public string CNPJCPFLocalEntrega
    {
      get;
      set;
    }
    public string EnderecoLocalEntrega
    {
      get;
      set;
    }
    public string EnderecoNumeroLocalEntrega
    {
      get;
      set;
    }
    public string EnderecoComplementoLocalEntrega
    {
      get;
      set;
    }
    public string BairroLocalEntrega
    {
      get;
      set;
    }
    public string CidadeLocalEntrega
    {
      get;
      set;
    }
    public string EstadoLocalEntrega
    {
      get;
      set;
    }
    public string CEPLocalEntrega
    {
      get;
      set;
    }
    /// <summary>
    /// Client address parts, the fallback LocalEntrega uses when NomeLocalEntrega is null or empty.
    /// </summary>
    public string NomeCliente
    {
      get;
      set;
    }
    public string CNPJCPFCliente
    {
      get;
      set;
    }
    public string EnderecoCliente
    {
      get;
      set;
    }
    public string EnderecoNumeroCliente
    {
      get;
      set;
    }
    public string EnderecoComplementoCliente
    {
      get;
      set;
    }
    public string BairroCliente
    {
      get;
      set;
    }
    public string CidadeCliente
    {
      get;
      set;
    }
    public string EstadoCliente
    {
      get;
      set;
    }
    public string CEPCliente
    {
      get;
      set;
    }
    public string LocalRetirada
    {
      get
      {
        string resultado;
        // An empty pickup name switches every part to the company fields, even if other pickup
        // fields are filled. Null parts format as empty text but keep their separators: name Loja,
        // document 1, street Rua A, number 10, no complement, district Centro, city X, state SP,
        // CEP 000 gives "Loja 1-Rua A,10 -Centro-X/SP-000".
        if (!string.IsNullOrEmpty(this.NomeLocalRetirada))
            resultado = string.Format("{0} {1}-{2},{3} {4}-{5}-{6}/{7}-{8}", this.NomeLocalRetirada, this.CNPJCPFLocalRetirada,
               this.EnderecoLocalRetirada, this.EnderecoNumeroLocalRetirada, this.EnderecoComplementoLocalRetirada, this.BairroLocalRetirada,
               this.CidadeLocalRetirada, this.EstadoLocalRetirada, this.CEPLocalRetirada);
        else
          resultado = string.Format("{0} {1}-{2},{3} {4}-{5}-{6}/{7}-{8}", this.NomeEmpresa, this.CNPJEmpresa,
               this.EnderecoEmpresa, this.EnderecoNumeroEmpresa, this.EnderecoComplementoEmpresa, this.BairroEmpresa,
               this.CidadeEmpresa, this.EstadoEmpresa, this.CEPEmpresa);
        return resultado;
      }
    }
    public string LocalEntrega
    {
      get
      {
        string resultado;
        // Same layout and rule as LocalRetirada, falling back to the client fields instead of the
        // company's.
        if (!string.IsNullOrEmpty(this.NomeLocalEntrega))
          resultado = string.Format("{0} {1}-{2},{3} {4}-{5}-{6}/{7}-{8}", this.NomeLocalEntrega, this.CNPJCPFLocalEntrega,
             this.EnderecoLocalEntrega, this.EnderecoNumeroLocalEntrega, this.EnderecoComplementoLocalEntrega, this.BairroLocalEntrega,
             this.CidadeLocalEntrega, this.EstadoLocalEntrega, this.CEPLocalEntrega);
        else
          resultado = string.Format("{0} {1}-{2},{3} {4}-{5}-{6}/{7}-{8}", this.NomeCliente, this.CNPJCPFCliente,
             this.EnderecoCliente, this.EnderecoNumeroCliente, this.EnderecoComplementoCliente, this.BairroCliente,
             this.CidadeCliente, this.EstadoCliente, this.CEPCliente);
        return resultado;
      }
    }
    #endregion
  }
}
