/*
 * Validates a link between an ICMS rule and an NCM code with an optional CEST, then audits it
 * under the parent rule. Inclusion checks required fields and rejects a link already made with the
 * same rule, NCM and CEST. Update checks only required fields, and delete and cancel add no rules.
 */
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;

// ReSharper disable once CheckNamespace
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    public class TAB_RegrasICMSNCM : EntidadeRN, IEntidade
    {
        #region [ P R O P R I E D A D E S ]

        public int Cod { get; set; }

        public string NCM { get; set; }

        public string CEST { get; set; }

        public int? CodRegrasICMS { get; set; }

        public virtual TAB_RegrasICMS TAB_RegrasICMS { get; set; }

        #endregion

        #region [ M E T O D O S ]
        #region [ V A L I D A Ç Õ E S ]
        public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            // The audit key is the parent rule's code, not this link's Cod, so entries are filed
            // under the ICMS rule.
            new Auditoria(_db).Gravar(auditoriaAcao, string.Format("{0} o NCM [{1}]", auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou", NCM), "Regras ICMS", CodRegrasICMS.ToString());
        }

        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        #endregion

        #region [ R E G R A S   D E   N E G Ó C I O ]

        private void ValidarCampos()
        {
            // Either the foreign key or an attached TAB_RegrasICMS object satisfies the rule. The
            // message is added only when Int() yields 0 and no object is attached.
            if (this.CodRegrasICMS.Int() == 0 && this.TAB_RegrasICMS == null)
                _inconformidades.Add(new RegraInvalida("Regras ICMS não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasICMSNCM>(x => x.CodRegrasICMS)));

            if (NCM == string.Empty)
                _inconformidades.Add(new RegraInvalida("NCM não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasICMSNCM>(x => x.NCM)));
        }

        private void ValidarRegistroDuplicado()
        {
            // A null or blank CEST is written back to the entity as an empty string before the
            // query, so the comparison and the saved value use the same form.
            if (string.IsNullOrWhiteSpace(CEST))
            {
                CEST = string.Empty;
            }

            // A row counts as a duplicate only with a different Cod and an exact match on rule,
            // NCM and CEST. For example, rule 3 with NCM 12345678 can be linked once without CEST
            // and again with CEST 0100100.
            var qryRegrasIpiNCM = from reNCM in _db.TAB_RegrasICMSNCM
                                  where reNCM.Cod != Cod &&
                                  reNCM.CodRegrasICMS == CodRegrasICMS &&
                                  reNCM.NCM == NCM &&
                                  reNCM.CEST == CEST
                                  select reNCM;

            if (qryRegrasIpiNCM.Any())
            {
                // The message reads "NCM já foi vinculado com esta regra de ICMS." when CEST is
                // empty and "NCM e CEST já foi vinculado…" otherwise. It is attached to the NCM
                // property in both cases.
                string descricaoCest = string.IsNullOrEmpty(CEST) ? "NCM" : "NCM e CEST";
                descricaoCest = $"{descricaoCest} já foi vinculado com esta regra de ICMS.";
                _inconformidades.Add(new RegraInvalida(descricaoCest, ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasICMSNCM>(x => x.NCM)));
            }
        }
        #endregion
        #endregion
    }
}
