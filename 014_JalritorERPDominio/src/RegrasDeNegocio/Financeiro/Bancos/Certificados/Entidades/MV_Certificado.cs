/*
 * Carries one bank certificate between callers and the rules: the query class fills only
 * identifiers, dates, Status and Ativo, while the save class copies most members onto the stored
 * row.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Certificados.Entidades
{
    using System;

    public class MV_Certificado
    {
        /// <summary>
        /// When true, the save looks up the stored row by Cod and updates it; when false, it
        /// inserts a new row and Cod is not read.
        /// </summary>
        public bool Edit { get; set; }

        public int Cod { get; set; }

        public int CodBancos { get; set; }

        public int? CodEmpresas { get; set; }

        public string DescricaoEmpresa { get; set; }

        public int? CodCidades { get; set; }

        public string Estado { get; set; }

        public string Email { get; set; }

        public bool Ativo { get; set; }

        public DateTime? DataCriacao { get; set; }

        public DateTime? DataVencimento { get; set; }

        public string Status { get; set; }

        public byte[] PrivateKey { get; set; }

        public byte[] PublicKey { get; set; }

        public byte[] RequisicaoCertificado { get; set; }

        public byte[] CertificadoDigital { get; set; }

        public byte[] ClientIDItau { get; set; }

        public byte[] TokenTemporarioItau { get; set; }

        public byte[] ChaveSessaoItau { get; set; }

        public int NumeroBanco { get; set; }
    }
}
