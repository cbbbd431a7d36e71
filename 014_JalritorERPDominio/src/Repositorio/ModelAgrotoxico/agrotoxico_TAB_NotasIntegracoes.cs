/*
 * Validates a record that ties CodNotas, CodProdutos and Lote to an integration of kind
 * TipoIntegracao, along with that integration's status fields. Validar stores the validation kind
 * and database context in inherited fields and then calls the inherited Validar(). Inclusion and
 * update share one sequence: normalise fields, then check required fields, then check duplicates.
 * Cancel and delete add no rules. Each failed rule is appended to the inherited _inconformidades
 * list as a RegraInvalida that pairs a message with the offending property's name, so several
 * failures can be reported together.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;

using System.Linq.Expressions;

using Jalritor.ERP.Dominio.RegrasDeNegocio;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.Util;
using Jalritor.Util.UI;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;


namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    public class agrotoxico_TAB_NotasIntegracoes : EntidadeRN, IEntidade
    {
        /// <summary>
        /// Both fields are set before the inherited Validar() runs, so any code it reaches sees the
        /// current kind and context.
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
            // A zero IDIntegracao means there is no integration id, so it is stored as null. For
            // example, 0 becomes null and 17 is kept.
            if (IDIntegracao == 0)
                IDIntegracao = null;
        }

        private void ValidarCampos()
        {
            // TipoIntegracao.Default counts as unset and is reported whatever the other fields
            // hold.
            if (TipoIntegracao == TipoIntegracao.Default)
                _inconformidades.Add(new RegraInvalida(
                    "Tipo de Integração não informado.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_NotasIntegracoes x) => x.TipoIntegracao)));

            // Only SIGEN integrations require a note, a product and a lot. For any other
            // non-default type these fields may stay 0 or blank. Each missing field adds its own
            // entry, so a SIGEN record with none of them yields three inconformities.
            if (TipoIntegracao == TipoIntegracao.SIGEN)
            {
                if (CodNotas == 0)
                    _inconformidades.Add(new RegraInvalida(
                    "Nota não informada.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_NotasIntegracoes x) => x.CodNotas)));

                if (CodProdutos == 0)
                    _inconformidades.Add(new RegraInvalida(
                    "Produto não informada.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_NotasIntegracoes x) => x.CodProdutos)));

                // IsNullOrWhiteSpace treats null, empty and blank lots alike, so a Lote of "  " is
                // rejected.
                if (string.IsNullOrWhiteSpace(Lote))
                    _inconformidades.Add(new RegraInvalida(
                    "Lote não informada.",
                    ReflectionHelper.RecuperaNomeDaPropriedade((agrotoxico_TAB_NotasIntegracoes x) => x.Lote)));
            }
        }

        private void ValidarRegistroDuplicado()
        {
        }

        public agrotoxico_TAB_NotasIntegracoes()
        {
        }

        /// <summary>
        /// The database produces Cod on insert, so a new instance carries the default 0 until it is
        /// saved.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodNotas { get; set; }
        public int CodProdutos { get; set; }
        public string Lote { get; set; }
        public int? IDIntegracao { get; set; }
        public TipoIntegracao TipoIntegracao { get; set; }
        public bool Integrado { get; set; }
        public bool? IntegradoCancelamento { get; set; }
        public DateTime? DataIntegracao { get; set; }
        public DateTime? DataIntegracaoCancelamento { get; set; }
        public string Motivo { get; set; }

        public virtual TAB_Notas TAB_Notas { get; set; }
        public virtual TAB_Produtos TAB_Produtos { get; set; }
    }
}
