/*
 * Holds one byte value for each named CRM activity field from Titulo to Matriz, for a user or user
 * group and an activity group, and validates and audits itself. Validar stores its arguments in
 * inherited fields, runs the inherited Validar, and then writes an audit entry. The insert and
 * update hooks run AjustarCampos and then ValidarCampos, which add broken rules to
 * _inconformidades.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_UsuariosPermissoesCRMAtividadesTiposCampos : EntidadeRN, IEntidade
    {
        /// <summary>
        /// The two inherited fields are set first, because the inherited Validar runs with whatever
        /// they hold and the audit call below reads _db.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
            // The text starts with Excluiu for a delete and with Gravou for any other action. With
            // Cod 42 and a non-delete action, it reads "Gravou Permissões campos opcionais de
            // atividades do CRM [42]". Cod is also passed as the audited record key.
            new Auditoria(_db).Gravar(auditoriaAcao, string.Format("{0} Permissões campos opcionais de atividades do CRM [{1}]", auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou", Cod.ToString()), "Permissões campos opcionais CRM", Cod.ToString(), "", false);
        }


        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();

        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
        }

        void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
            // A user or a group is enough on its own. The rule fires only when both keys convert
            // to 0 through ConversorHelper.Int, and it is reported against the CodUsuarios
            // property name.
            if (ConversorHelper.Int(CodUsuarios) == 0 && ConversorHelper.Int(CodUsuariosGrupos) == 0)
            {
                _inconformidades.Add(new RegraInvalida("Usuário/grupo não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_UsuariosPermissoesCRMAtividadesTiposCampos>(x => x.CodUsuarios)));
            }
            // CodAtividadesGrupos is a non-nullable int, so an unassigned value is 0 and gets
            // reported.
            if (CodAtividadesGrupos == 0) _inconformidades.Add(new RegraInvalida("Grupo da atividade não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_UsuariosPermissoesCRMAtividadesTiposCampos>(x => x.CodAtividadesGrupos)));
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int? CodUsuarios { get; set; }
        public int? CodUsuariosGrupos { get; set; }
        public int CodAtividadesGrupos { get; set; }
        /// <summary>
        /// ValidarCampos checks none of these byte columns, so any value from 0 to 255 passes.
        /// </summary>
        public byte Titulo { get; set; }
        public byte Descricao { get; set; }
        public byte Solicitante { get; set; }
        public byte Prioridade { get; set; }
        public byte Sprint { get; set; }
        public byte Acompanhamento { get; set; }
        public byte DataPrevisao { get; set; }
        public byte TempoEstimado { get; set; }
        public byte Contrato { get; set; }
        public byte Itens_Produtos { get; set; }
        public byte Arquivos { get; set; }
        public byte Documentos { get; set; }
        public byte Valor { get; set; }
        public byte Produtos { get; set; }
        public byte Qualificacao { get; set; }
        public byte Projeto { get; set; }
        public byte Dados_de_Acesso { get; set; }
        public byte Responsavel { get; set; }
        public byte ProdutosFilhosCRM { get; set; }
        public byte DescricaoInterna { get; set; }
        public byte Analise { get; set; }
        public byte Solucao { get; set; }
        public byte Participantes { get; set; }
        public byte Matriz { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual TAB_UsuariosGrupos TAB_UsuariosGrupos { get; set; }
        public virtual crm_TAB_AtividadesGrupos crm_TAB_AtividadesGrupos { get; set; }
    }
}
