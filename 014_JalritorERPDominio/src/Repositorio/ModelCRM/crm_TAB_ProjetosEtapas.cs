/*
 * Holds a stage of a project, named by a level text and a description, with an optional number of
 * planned minutes, and checks it before it is saved or deleted. Validar sets the inherited
 * validation type and context, calls the base's parameterless Validar and audits the action under
 * "Etapa Contrato". Include and update run AjustarCampos, ValidarCampos and
 * ValidarRegistroDuplicado in that order. AjustarCampos comes first because it turns zero or
 * negative minutes into null, so the project-hours check sees only positive values. Deletion is
 * refused while crm_TAB_Atividades holds any activity.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    public class crm_TAB_ProjetosEtapas : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            Auditoria auditoria = new Auditoria(_db);
            string complemento = string.Format("{0} Etapa [{1}] do Projeto [{2} - {3}]"
                                               , auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou"
                                               , this.Descricao
                                               , this.CodProjetos.ToString()
                                               , this.crm_TAB_Projetos != null ? this.crm_TAB_Projetos.Descricao : "");
            auditoria.Gravar(auditoriaAcao, complemento, "Etapa Contrato", this.Cod.ToString());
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

        /// <summary>
        /// Counts the in-memory collection, which the constructor starts as an empty HashSet. The
        /// rule passes an empty property name rather than naming a field, and the message shows the
        /// stage's level and description.
        /// </summary>
        protected override void ValidarAoExcluir()
        {
            if (this.crm_TAB_Atividades.Count() > 0)
                _inconformidades.Add(new RegraInvalida(string.Format("Não é permitida a exclusão, Etapa [{0} - {1}] possui atividades relacionadas",
                                                                     this.Nivel,
                                                                     this.Descricao),
                                                       "",
                                                       2));
        }

        /// <summary>
        /// Zero and negative values become null, so 0 or -30 is stored as no estimate.
        /// </summary>
        private void AjustarCampos()
        {
            if(this.MinutosPrevistos <= 0)
                this.MinutosPrevistos = null;
        }

        /// <summary>
        /// The level is limited to 30 characters and the description to 50, and null or empty
        /// counts as missing for both.
        /// </summary>
        private void ValidarCampos()
        {
            if (this.CodProjetos == 0 && this.crm_TAB_Projetos == null)
                _inconformidades.Add(new RegraInvalida("Projeto não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosEtapas>(x => x.CodProjetos), 2));
            if (string.IsNullOrEmpty(this.Nivel))
                _inconformidades.Add(new RegraInvalida("Nível não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosEtapas>(x => x.Nivel), 2));
            else if (this.Nivel.Length > 30)
                _inconformidades.Add(new RegraInvalida("Nível inválido, o nível pode conter no máximo 30 caracteres.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosEtapas>(x => x.Nivel), 2));
            if (string.IsNullOrEmpty(this.Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosEtapas>(x => x.Descricao), 2));
            else if (this.Descricao.Length > 50)
                _inconformidades.Add(new RegraInvalida("Descrição inválida, a descrição pode conter no máximo 50 caracteres.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosEtapas>(x => x.Descricao), 2));

            // Sums the planned minutes of every other stage of the same project, with null minutes
            // adding nothing, and adds this stage's minutes. The total must not exceed the
            // project's HorasPrevista converted to minutes.
            if (Evvavex.Util.ConversorHelper.Int(this.MinutosPrevistos) > 0)
            {
                // Cod != this.Cod leaves out the stored copy of this stage on an update, so its
                // old minutes are replaced rather than counted twice. An empty or all-null set
                // contributes 0 through GetValueOrDefault.
                int? minutosEtapas = (from eta in _db.crm_TAB_ProjetosEtapas
                          where eta.Cod != this.Cod
                          && eta.CodProjetos == this.CodProjetos
                          select eta.MinutosPrevistos).Sum(x => x).GetValueOrDefault() + this.MinutosPrevistos;
                // Uses the attached project if there is one and otherwise looks it up with Find by
                // CodProjetos. For example, other stages total 120 minutes, this one has 90 and
                // the project has 3 hours: 210 > 180, so the rule is added. With 60 minutes the
                // total is 180, which passes.
                if (minutosEtapas > Evvavex.Util.ConversorHelper.Int((this.crm_TAB_Projetos ?? _db.Set<crm_TAB_Projetos>().Find(this.CodProjetos)).HorasPrevista) * 60)
                    _inconformidades.Add(new RegraInvalida("As horas previstas das etapas não podem ser maior que as horas previstas do projeto.", 
                                                           Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosEtapas>(x => x.MinutosPrevistos),
                                                           2));
            }
        }

        /// <summary>
        /// Descriptions may not repeat within one project, but the same description is allowed in
        /// another project. Equals is evaluated as part of the database query.
        /// </summary>
        private void ValidarRegistroDuplicado()
        {
            var itens = from eta in _db.crm_TAB_ProjetosEtapas
                        where eta.Cod != this.Cod
                        && eta.CodProjetos == this.CodProjetos
                        && eta.Descricao.Equals(this.Descricao)
                        select eta;
            if (itens.Count() > 0)
                _inconformidades.Add(new RegraInvalida(string.Format("Etapa [{0}] já cadastrada.", this.Descricao),
                                                       Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_ProjetosEtapas>(x => x.Descricao),
                                                       2));
        }

        /// <summary>
        /// Starts with an empty activity set so that ValidarAoExcluir can count it on a new stage
        /// without a null check.
        /// </summary>
        public crm_TAB_ProjetosEtapas()
        {
            this.crm_TAB_Atividades = new HashSet<crm_TAB_Atividades>();
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public DateTime DataPrevisao { get; set; }
        public int CodProjetos { get; set; }
        public string Descricao { get; set; }
        public string Nivel { get; set; }
        public int? MinutosPrevistos { get; set; }

        public virtual crm_TAB_Projetos crm_TAB_Projetos { get; set; }
        public virtual ICollection<crm_TAB_Atividades> crm_TAB_Atividades { get; set; }
        public virtual ICollection<crm_TAB_ProjetosEtapasAlteracoesPrevisao> crm_TAB_ProjetosEtapasAlteracoesPrevisao { get; set; }
    }
}
