/*
 * Two flat records for approvers: one is an approver's row in a value range, with its level,
 * active flag and "code - description" label; the other pairs an approver row key with an email
 * address and the codes of a product group and a cost centre.
 */
#region Usings

using Jalritor.ERP.Dominio.Repositorio.ModelERP;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes.FaixasValores.Aprovadores.Entidades
{
    public class MV_Aprovadores
    {
        #region Propriedades

        public int Cod { get; set; }

        public int CodGruposAprovacoesFaixasValores { get; set; }

        public int CodUsuariosAprovadores { get; set; }

        public byte NivelUsuariosAprovadores { get; set; }

        public string UsuarioAprovador { get; set; }

        public bool Ativo { get; set; }

        #endregion
    }

    public class MV_UsuariosEmails
    {
        #region Propriedades

        public int CodGruposAprovacoesFaixasValoresAprovadores { get; set; }

        public string Email { get; set; }

        public int CodProdutosGrupos { get; set; }

        public int CodCentrosCusto { get; set; }

        #endregion
    }
}
