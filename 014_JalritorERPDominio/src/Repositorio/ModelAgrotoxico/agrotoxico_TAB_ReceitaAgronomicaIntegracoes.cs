/*
 * Validates an integration record for an agronomic prescription. Validar stores the validation
 * kind and database context in inherited fields and then calls the inherited Validar(). Inclusion
 * and update both run adjust, field checks and duplicate checks in that order, but only the field
 * checks carry rules. The prescription key must be non-zero and the integration type must not be
 * Default.
 */
using System;

using System.Linq.Expressions;

using Jalritor.ERP.Dominio.RegrasDeNegocio;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.Util;
using Jalritor.Util.UI;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;


namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    public class agrotoxico_TAB_ReceitaAgronomicaIntegracoes : EntidadeRN, IEntidade
    {
        /// <summary>
        /// The kind and context are stored before the inherited Validar() runs, so anything it
        /// reaches uses the current database context.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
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
            // The two checks run independently, so a record missing both the prescription and the
            // type gets two inconformities.
            if (CodReceitaAgronomica == 0)
                _inconformidades.Add(new RegraInvalida(
                    "Receita não informada.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_ReceitaAgronomicaIntegracoes x) => x.CodReceitaAgronomica)));

            // Default is the enum's unset value and is rejected for every integration kind.
            if (TipoIntegracao == TipoIntegracao.Default)
                _inconformidades.Add(new RegraInvalida(
                    "Tipo de Integração não informado.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_ReceitaAgronomicaIntegracoes x) => x.TipoIntegracao)));
        }

        private void ValidarRegistroDuplicado()
        {
        }

        public agrotoxico_TAB_ReceitaAgronomicaIntegracoes()
        {
        }

        /// <summary>
        /// This class declares no Cod property of its own. CodReceitaAgronomica is the value that
        /// ties it to its prescription.
        /// </summary>
        public int CodReceitaAgronomica { get; set; }
        public TipoIntegracao TipoIntegracao { get; set; }
        public bool Integrado { get; set; }
        public bool? IntegradoCancelamento { get; set; }
        public DateTime? DataIntegracao { get; set; }
        public DateTime? DataIntegracaoCancelamento { get; set; }
        public string Motivo { get; set; }
        public string NumeroReceita { get; set; }

        /// <summary>
        /// Navigation to the prescription that CodReceitaAgronomica refers to.
        /// </summary>
        public virtual agrotoxico_TAB_ReceitaAgronomica agrotoxico_TAB_ReceitaAgronomica { get; set; }
    }
}
