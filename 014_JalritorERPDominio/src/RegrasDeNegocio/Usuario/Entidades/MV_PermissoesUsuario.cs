/*
 * Carries a user's code, the byte flags for each kind of release-password registration the user
 * may do, and the codes of the user's companies.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades
{
    public class MV_PermissoesUsuario
    {
        public MV_PermissoesUsuario()
        {
            // Starts the company list empty, so callers can add codes without checking for null.
            CodEmpresas = new List<int>();
        }
        public int Cod { get; set; }
        public byte PermiteCadastrarSenhaLiberacaoBaixaTitulos { get; set; }
        public byte PermiteCadastrarSenhaLiberacaoCancExcluDocumentos { get; set; }
        public byte PermiteCadastrarSenhaLiberacaoClientesDevedores { get; set; }
        public byte PermiteCadastrarSenhaLiberacaoExclItensOS { get; set; }
        public byte PermiteCadastrarSenhaLiberacaoLimiteCredito { get; set; }
        public byte PermiteCadastrarSenhaLiberacaoNFNaturezaBloqueada { get; set; }
        public byte PermiteCadastrarSenhaLiberacaoPrecoMinimo { get; set; }

        public List<int> CodEmpresas { get; set; }
    }
}
