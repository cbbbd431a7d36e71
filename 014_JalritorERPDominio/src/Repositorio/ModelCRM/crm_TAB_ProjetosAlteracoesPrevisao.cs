/*
 * Records a change to a project's forecast date, keeping the new and previous dates, the user, the
 * change date and a reason. Insert and update collect problems for a missing project, an empty
 * reason or an unset new forecast date. The adjust and duplicate steps and the delete and cancel
 * hooks do nothing.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Diagnostics.CodeAnalysis;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    public class crm_TAB_ProjetosAlteracoesPrevisao : EntidadeRN, IEntidade
    {
        public int Cod { get; set; }
        public int CodProjetos { get; set; }
        public int CodUsuarios { get; set; }
        public DateTime DataAlteracao { get; set; }
        public DateTime NovaDataPrevisao { get; set; }
        /// <summary>
        /// Nullable, so a change can record that no earlier forecast existed.
        /// </summary>
        public DateTime? AntigaDataPrevisao { get; set; }
        public string Motivo { get; set; }

        public virtual crm_TAB_Projetos crm_TAB_Projetos { get; set; }

        public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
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

        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
            // A zero project code still passes when the navigation property holds a project, so a
            // record attached to its project object is accepted before the key is filled.
            if (Evvavex.Util.ConversorHelper.Int(this.CodProjetos) == 0 && this.crm_TAB_Projetos == null)
                _inconformidades.Add(new RegraInvalida("Código do Projeto não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosAlteracoesPrevisao>(x => x.CodProjetos)));

            if (string.IsNullOrEmpty(this.Motivo))
                _inconformidades.Add(new RegraInvalida("Motivo não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosAlteracoesPrevisao>(x => x.Motivo)));

            // DateTime.MinValue is the default of an unassigned DateTime, so it stands for a date
            // never set.
            if (NovaDataPrevisao == DateTime.MinValue)
                _inconformidades.Add(new RegraInvalida("Data de Previsão não informada.", "DataPrevisao"));
        }

        private void ValidarRegistroDuplicado()
        {
        }
    }
}
