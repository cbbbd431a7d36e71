/*
 * Holds one byte Valor for a user or user group, a CRM activity group and one
 * TAB_CamposEspecificos entry, and validates and audits itself. The flow matches the
 * optional-field class above: store the arguments in inherited fields, run the inherited Validar,
 * then audit. The extra descricaoCampo argument is used only in the audit text.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, string descricaoCampo)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
            // The text starts with Excluiu for a delete and with Gravou otherwise. With Cod 7 and
            // descricaoCampo "Prazo", it ends in "[7 - Prazo]".
            new Auditoria(_db).Gravar(auditoriaAcao, string.Format("{0} Permissões campos específicos de atividades do CRM [{1} - {2}]", auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou", Cod.ToString(), descricaoCampo), "Permissões campos específicos CRM", Cod.ToString(), "", false);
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
            // The rule fires only when both keys convert to 0, so setting either one passes.
            if (ConversorHelper.Int(CodUsuarios) == 0 && ConversorHelper.Int(CodUsuariosGrupos) == 0) _inconformidades.Add(new RegraInvalida("Usuário/grupo não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos>(x => x.CodUsuarios)));
            if (CodAtividadesGrupos == 0) _inconformidades.Add(new RegraInvalida("Grupo da atividade não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos>(x => x.CodAtividadesGrupos)));
            // Unlike the optional-field class, this one also requires a specific field key. Its
            // unset default, 0, is reported.
            if (CodCamposEspecificos == 0) _inconformidades.Add(new RegraInvalida("Campo específico não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos>(x => x.CodCamposEspecificos)));
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int? CodUsuarios { get; set; }
        public int? CodUsuariosGrupos { get; set; }
        public int CodAtividadesGrupos { get; set; }
        public int CodCamposEspecificos { get; set; }
        /// <summary>
        /// Valor is not validated, so any byte value is accepted.
        /// </summary>
        public byte Valor { get; set; }
        public virtual TAB_CamposEspecificos TAB_CamposEspecificos { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual TAB_UsuariosGrupos TAB_UsuariosGrupos { get; set; }
        public virtual crm_TAB_AtividadesGrupos crm_TAB_AtividadesGrupos { get; set; }
    }
}
