/*
 * Links a culture to an external integration code, and on every save validates the link and writes
 * an audit entry. Validar stores the validation kind and data context in inherited fields, then
 * runs the inherited Validar, whose ValidarAo* overrides here supply the per-operation checks, and
 * then records the audit line. Insert and update run the same three steps in order: tidy
 * Descricao, check the required fields, then reject a second row with the same culture and
 * integration type. Cancel and delete add no checks of their own.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.Linq;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_CulturasIntegracoes : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            // Both fields must be set before the inherited Validar runs, because the duplicate
            // check below queries _db.
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            this.Validar();

            // The audit is written after validation. The message says Excluiu only when the
            // inherited auditoriaAcao is Excluiu and Gravou otherwise; it names the type's
            // description and the integration code, and the record key is Cod.
            new Auditoria(_db).Gravar(
                auditoriaAcao,
                string.Format("{0} Cultura Integração Estados [{1} - {2}]",
                    auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou",
                    TipoIntegracao.RetornaDescricaoDoEnumerado(true),
                    CodigoIntegracao
                ),
                "Cultura Integração Estados",
                Cod.ToString());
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
            // Blank or whitespace-only text is stored as null, so "   " becomes null.
            if (string.IsNullOrWhiteSpace(Descricao))
                Descricao = null;
        }

        private void ValidarCampos()
        {
            // A culture counts as given either by key or by an attached navigation object, so a
            // culture not yet saved (key 0) still passes.
            if (CodCulturas == 0 && TAB_Culturas == null)
                _inconformidades.Add(new RegraInvalida("Cultura não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_CulturasIntegracoes>(x => x.CodCulturas)));

            if (TipoIntegracao == 0)
                _inconformidades.Add(new RegraInvalida("Tipo de Integração não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_CulturasIntegracoes>(x => x.TipoIntegracao)));

            // A code of "0" is treated as missing, the same as null or empty.
            if (string.IsNullOrEmpty(CodigoIntegracao) || CodigoIntegracao == "0")
                _inconformidades.Add(new RegraInvalida("Código Integração não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_CulturasIntegracoes>(x => x.CodigoIntegracao)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Excluding the current Cod keeps an update from matching its own row.
            // CodigoIntegracao is not compared, so two different codes for the same culture and
            // type still conflict.
            IQueryable<TAB_CulturasIntegracoes> query = _db.TAB_CulturasIntegracoes.Where(integracoes => integracoes.Cod != Cod && integracoes.CodCulturas == CodCulturas && integracoes.TipoIntegracao == TipoIntegracao);
            if (query.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida(string.Format("Tipo de Integração já associado a cultura."), ReflectionHelper.RecuperaNomeDaPropriedade<TAB_CulturasIntegracoes>(x => x.CodigoIntegracao)));
            }
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodCulturas { get; set; }
        public TipoIntegracao TipoIntegracao { get; set; }
        public string CodigoIntegracao { get; set; }
        public string Descricao { get; set; }

        public virtual TAB_Culturas TAB_Culturas { get; set; }
    }
}
