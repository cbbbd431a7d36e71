/*
 * Validates and audits an agrochemical unit of measure, made of a TipoUnidade, a Descricao and an
 * optional integration code. Validar stores the inherited kind and context, runs the inherited
 * Validar(), and then writes an Auditoria entry. Inclusion and update require a non-Default type
 * and a description, and they reject a second unit with the same type and description. Deletion is
 * refused while either of the two prescription diagnostic collections still holds an entry. The
 * constructor creates all three collections, so a new instance starts with empty sets rather than
 * nulls.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;

using System.Linq.Expressions;

using Jalritor.ERP.Dominio.RegrasDeNegocio;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.Util;
using Jalritor.Util.UI;
using Evvavex.Util;

using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;


namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    public class agrotoxico_TAB_UnidadesMedidas : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            // For example, saving unit 12 described as "L" records "Gravou Unidade de Medida
            // Agrotóxicos [12 - L]". On delete the verb becomes "Excluiu".
            new Auditoria(_db).Gravar(
                auditoriaAcao,
                string.Format("{0} Unidade de Medida Agrotóxicos [{1} - {2}]",
                    auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou",
                    Cod.ToString(),
                    Descricao),
                "Unidade Medida Agrotóxicos",
                Cod.ToString(),
                "",
                false);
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
            // Either collection being non-empty blocks deletion. A unit used only for dosage is
            // protected just as much as one used only for the area to treat. The message includes
            // Descricao so the user sees which unit is blocked.
            if (agrotoxico_TAB_ReceitaDiagnosticos_AreaTratar.Count() > 0 ||
                agrotoxico_TAB_ReceitaDiagnosticos_Dosagem.Count() > 0)
                _inconformidades.Add(new RegraInvalida(
                    $"Não é possível excluir a unidade de medida [{Descricao}], existem receitas relacionadas.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_Diagnosticos x) => x.Descricao)));
        }

        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
            // Default is the enum's unset value. The two checks are independent, so a record with
            // neither a type nor a description gets both errors.
            if (TipoUnidade == TipoUnidadesMedidas.Default)
                _inconformidades.Add(new RegraInvalida(
                    "Tipo de Unidade não informada.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_UnidadesMedidas x) => x.TipoUnidade)));

            if (string.IsNullOrWhiteSpace(Descricao))
                _inconformidades.Add(new RegraInvalida(
                    "Descrição não informada.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_UnidadesMedidas x) => x.Descricao)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Two units clash only when both type and description match, so the same description
            // under another TipoUnidade is allowed. Descricao is passed to the query as given,
            // with no trimming. The current Cod is excluded so an update does not match itself.
            var queryUnidadesMedidas = _db.agrotoxico_TAB_UnidadesMedidas
                .Where(uni =>
                    uni.Cod != Cod && uni.TipoUnidade == TipoUnidade && uni.Descricao == Descricao);

            if (queryUnidadesMedidas.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida($"Unidade de Medida Agrotóxicos já cadastrada.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_UnidadesMedidas d) => d.Descricao)));
            }
        }

        /// <summary>
        /// Creating empty sets here lets ValidarAoExcluir call Count() on a newly constructed
        /// instance without hitting a null reference.
        /// </summary>
        public agrotoxico_TAB_UnidadesMedidas()
        {
            this.agrotoxico_TAB_UnidadesMedidasIntegracoes = new HashSet<agrotoxico_TAB_UnidadesMedidasIntegracoes>();
            agrotoxico_TAB_ReceitaDiagnosticos_AreaTratar = new HashSet<agrotoxico_TAB_ReceitaDiagnosticos>();
            agrotoxico_TAB_ReceitaDiagnosticos_Dosagem = new HashSet<agrotoxico_TAB_ReceitaDiagnosticos>();
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public TipoUnidadesMedidas TipoUnidade { get; set; }
        public string Descricao { get; set; }
        public int? CodUnidadeMedidaIntegracaoReceituarioPortal { get; set; }

        public virtual ICollection<agrotoxico_TAB_UnidadesMedidasIntegracoes> agrotoxico_TAB_UnidadesMedidasIntegracoes { get; set; }
        /// <summary>
        /// These are two collections of the same entity type, one for each relationship, so
        /// prescription diagnostics can refer to a unit in two different roles.
        /// </summary>
        public virtual ICollection<agrotoxico_TAB_ReceitaDiagnosticos> agrotoxico_TAB_ReceitaDiagnosticos_AreaTratar { get; set; }
        public virtual ICollection<agrotoxico_TAB_ReceitaDiagnosticos> agrotoxico_TAB_ReceitaDiagnosticos_Dosagem { get; set; }
    }
}
