using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades
{
    /// <summary>
    /// A user who may release passwords remotely: which kinds of release each flag allows (1 allows),
    /// the discount cap, and the companies the release is limited to (none: any company).
    /// </summary>
    public class MV_PermissaoUsuarioSenhaLiberacao
    {
        public int Cod { get; set; }
        public int PermiteCadastrarSenhaLiberacaoBaixaTitulos { get; set; }
        public int PermiteCadastrarSenhaLiberacaoCancExcluDocumentos { get; set; }
        public int PermiteCadastrarSenhaLiberacaoClientesDevedores { get; set; }
        public int PermiteCadastrarSenhaLiberacaoExclItensOS { get; set; }
        public int PermiteCadastrarSenhaLiberacaoLimiteCredito { get; set; }
        public int PermiteCadastrarSenhaLiberacaoNFNaturezaBloqueada { get; set; }
        public int PermiteCadastrarSenhaLiberacaoPrecoMinimo { get; set; }
        public decimal PercentualDescontoMaximoSenhaLiberacao { get; set; }
        public List<int> CodEmpresas { get; set; }
    }
}
