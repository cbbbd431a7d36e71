/*
 * Links a payment method (CodMeiosPagamentos) to a payment form (CodFormasPagamentos) and
 * validates that link. Validar stores the type and context, runs the base validation, then writes
 * an audit entry naming this Cod and CodMeiosPagamentos. Insert and update both require a nonzero
 * CodFormasPagamentos and reject a second row with the same method and form pair. Cancel and
 * delete add no checks.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_MeiosPagamentosFormas : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            // The audit entry is written once Validar returns. Its text says Excluiu when
            // auditoriaAcao is Excluiu and Gravou otherwise, and it stamps the current local time
            // as dd/MM/yyyy HH:mm:ss.
            new Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} [Forma de Pagamento: {Cod.ToString()} do Meio de Pagamento: {CodMeiosPagamentos.ToString()}, Data: {DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss")}]", "MeiosPagamentosFormas", Cod.ToString(), string.Empty, false);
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
            // A form code of 0 counts as not informed, and the inconformidade is tied to the
            // CodFormasPagamentos property name.
            if (CodFormasPagamentos == 0)
            {
                _inconformidades.Add(new RegraInvalida("Forma de pagamento não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_MeiosPagamentosFormas>(x => x.CodFormasPagamentos)));
            }
        }

        private void ValidarRegistroDuplicado()
        {
            // Excluding this.Cod keeps an update from matching its own stored row. For method 3
            // and form 5 saved as Cod 7, updating Cod 7 finds nothing, while another row Cod 9
            // with method 3 and form 5 is reported as a duplicate.
            var query = _db.TAB_MeiosPagamentosFormas.Where(c => c.Cod != this.Cod && c.CodFormasPagamentos == CodFormasPagamentos && c.CodMeiosPagamentos == CodMeiosPagamentos);
            if (query.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida("forma de Pagamento já cadastrado para este meio de pagamento."));
            }
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int? CodMeiosPagamentos { get; set; }
        public int CodFormasPagamentos { get; set; }
        public int? CodUsuarios { get; set; }

        public virtual TAB_MeiosPagamentos TAB_MeiosPagamentos { get; set; }
    }
}
