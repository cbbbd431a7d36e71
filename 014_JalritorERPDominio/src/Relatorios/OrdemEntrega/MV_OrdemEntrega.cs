/*
 * Plain data row carrying a delivery order's header into the report; its only logic is Clone.
 * Every property is an int, long, decimal, DateTime or string.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.OrdemEntrega
{
    /// <summary>
    /// Header of a delivery order (one row per printed copy, Via): the issuing company, the note,
    /// the customer and the note's charges, as the report's query names them.
    /// </summary>
    public class MV_OrdemEntrega
    {
        /// <summary>
        /// A copy made with Clone keeps the same Via, so the caller sets it on each copy.
        /// </summary>
        public int Via { get; set; }
        public int CodNotas { get; set; }
        public string Empresa { get; set; }
        public string EnderecoEmpresa { get; set; }
        public string BairroEmpresa { get; set; }
        public string CNPJEmpresa { get; set; }
        public string IEEmpresa { get; set; }
        public string CidadeEmpresa { get; set; }
        public string CepEmpresa { get; set; }
        public string TelefoneEmpresa { get; set; }
        public string EmailEmpresa { get; set; }
        public string Titulo { get; set; }
        public string TituloCancelado { get; set; }
        public long Numero { get; set; }
        public DateTime Data { get; set; }
        public string Natureza { get; set; }
        public string ObservacaoCNF { get; set; }
        public string Observacao { get; set; }
        public string ObservacaoPV { get; set; }
        /// <summary>
        /// The charges are non-nullable decimals, unlike the nullable Valor and Data of
        /// MV_OrdemEntregaPagamento, so each row holds a value for every charge.
        /// </summary>
        public decimal ValorRoyalties { get; set; }
        public decimal ValorFunrural { get; set; }
        public decimal ValorSenar { get; set; }
        public decimal ValorFrete { get; set; }
        public decimal ValorDesconto { get; set; }
        public decimal ValorAcrescimo { get; set; }
        public string Cliente { get; set; }
        public string NomeFantasiaCliente { get; set; }
        public string CPFCNPJ { get; set; }
        public string Bairro { get; set; }
        public string CEP { get; set; }
        public string Endereco { get; set; }
        public string Cidade { get; set; }
        public string Telefone { get; set; }
        public string Vendedor { get; set; }
        public string HoraEmissao { get; set; }
        public string Situacao { get; set; }
        public string Transportador { get; set; }
        public decimal ValorDespesas { get; set; }
        public string UF { get; set; }

        /// <summary>A copy of the row, for one more printed copy.</summary>
        public MV_OrdemEntrega Clone()
        {
            // MemberwiseClone makes a shallow copy, but no field holds a mutable object, so the
            // copy shares nothing that can change. Setting Via on the copy leaves the original
            // unchanged.
            return (MV_OrdemEntrega)MemberwiseClone();
        }
    }
}
