/*
 * Checks a link between a seed category and a state integration type and code before it is saved,
 * then writes an audit entry. Validar stores the validation type and database context in inherited
 * fields and runs the inherited Validar(). The insert and update hooks here both run the same
 * steps in order: blank the description if it is empty, check the required values, then query the
 * table for another row with the same category and type. Each failure is added to the inherited
 * inconformity list.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_CategoriaSementesIntegracoesEstaduais : EntidadeRN, IEntidade
    {
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodCategoria { get; set; }
        public TipoIntegracao TipoIntegracaoEstadual { get; set; }
        public int CodIntegracaoEstadual { get; set; }
        public string DescricaoIntegracaoEstadual { get; set; }
        public virtual TAB_Categorias TAB_Categorias { get; set; }

        /// <summary>
        /// The context has to be set before Validar() runs, because the duplicate check queries
        /// through _db.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();

            // The audit text starts with "Excluiu" only when the inherited action is Excluiu,
            // otherwise with "Gravou". It then adds the type's enum description and the state
            // code, as in "[description - 10]", and uses the row's Cod as the audit key.
            new RegrasDeNegocio.Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Categoria Sementes Integrações Estaduais [{Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(TipoIntegracaoEstadual, true)} - {CodIntegracaoEstadual}]", "Categoria Sementes Integrações Estaduais", Cod.ToString(), "", false);
        }

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        #region Métodos

        private void AjustarCampos()
        {
            // Empty and whitespace-only descriptions are both stored as null, so "" and "   " end
            // up the same.
            if (String.IsNullOrWhiteSpace(DescricaoIntegracaoEstadual))
                DescricaoIntegracaoEstadual = null;
        }

        private void ValidarCampos()
        {
            // Either the key or the navigation object counts as a category. A category that is
            // still being created with this row therefore passes while its key is 0.
            if (CodCategoria == 0 && TAB_Categorias == null)
                _inconformidades.Add(new RegraInvalida("Categoria não informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_CategoriaSementesIntegracoesEstaduais>(x => x.CodCategoria)));

            if (TipoIntegracaoEstadual == TipoIntegracao.Nenhum)
                _inconformidades.Add(new RegraInvalida("Tipo de Integração não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_CategoriaSementesIntegracoesEstaduais>(x => x.TipoIntegracaoEstadual)));

            if (CodIntegracaoEstadual == 0)
                _inconformidades.Add(new RegraInvalida("Código Integração não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_CategoriaSementesIntegracoesEstaduais>(x => x.CodIntegracaoEstadual)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Cod != Cod leaves out the row being edited, so an update does not match itself. The
            // state code is not part of the match. If category 5 already has a type with code 10,
            // a second row with that type and code 20 is still rejected.
            var regra = from integracoes in _db.TAB_CategoriaSementesIntegracoesEstaduais
                        where
                            integracoes.Cod != Cod &&
                            integracoes.CodCategoria == CodCategoria
                            &&
                            integracoes.TipoIntegracaoEstadual == TipoIntegracaoEstadual
                        select integracoes;

            if (regra.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida($"Tipo de Integração já associado à categoria.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_CategoriaSementesIntegracoesEstaduais>(x => x.CodIntegracaoEstadual)));
            }
        }


        #endregion
    }
}
