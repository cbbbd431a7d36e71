/*
 * Carries the data of one remote release request: who asks, who releases, the company and serial,
 * the release type, the request and answer state flags, and the content shown in the modal.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.SenhaLiberacao;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.SenhasLiberacao.Entidades
{
    public class MV_SenhaLiberacaoRemotaDadosRequisicao
    {
        /// <summary>
        /// Both collections start out non-null, so callers can add user codes or fill the modal
        /// content without checking for null first; the public setters can still replace them with
        /// null.
        /// </summary>
        public MV_SenhaLiberacaoRemotaDadosRequisicao()
        {
            DadosModal = new MV_SenhaLiberacaoRemotaMensagem();
            UsuariosPermissoes = new List<int>();
        }

        public int CodUsuariosRequisicao { get; set; }
        public string DescricaoUsuariosRequisicao { get; set; }
        public int CodUsuariosLiberador { get; set; }
        public int CodigoEmpresaAtiva { get; set; }
        public string Serial { get; set; }
        public TipoLiberacaoSenha TipoSenhaLiberacao { get; set; }
        public string ModalId { get; set; }
        public bool Cancelar { get; set; }
        public string IdSolicitacaoLiberacao { get; set; }
        public bool SolicitacaoLiberacao { get; set; }
        public bool RespostaSolicitacaoLiberacao { get; set; }
        public bool Aprovado { get; set; }
        public string ObservacaoLiberacaoRemota { get; set; }

        public MV_SenhaLiberacaoRemotaMensagem DadosModal { get; set; }
        public List<int> UsuariosPermissoes { get; set; }
    }
}
