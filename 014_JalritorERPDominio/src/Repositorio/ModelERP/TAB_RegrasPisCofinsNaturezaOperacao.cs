/*
 * Validates a link between a nature-of-operation record and a PIS/COFINS rule set, then writes an
 * audit entry. Validar stores the validation type and database context in inherited fields, runs
 * the inherited validation, and records the audit. The overrides report problems by adding
 * RegraInvalida entries to _inconformidades instead of throwing, so several problems can be
 * reported together. Inclusion checks the required keys and uniqueness, update checks only the
 * keys, and cancel and delete add nothing.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.Linq;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    using Evvavex.Util;

    public class TAB_RegrasPisCofinsNaturezaOperacao : EntidadeRN, IEntidade
    {
        public int Cod { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public int CodRegrasPisCofins { get; set; }
        public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }
        public virtual TAB_RegrasPisCofins TAB_RegrasPisCofins { get; set; }

        /// <summary>
        /// _db must be set before the inherited Validar runs, because the duplicate check queries
        /// it. The audit text says Excluiu when auditoriaAcao is Auditoria.Acao.Excluiu and Gravou
        /// otherwise, and the entry is keyed by CodRegrasPisCofins rather than by Cod.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            new Auditoria(_db).Gravar(auditoriaAcao,
                $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} a Natureza de operação [{this.CodNaturezaOperacao}]",
                "Regras PIS/COFINS", this.CodRegrasPisCofins.ToString());
        }

        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        /// <summary>
        /// Updates skip the duplicate check, so changing the pair on an existing row to one that is
        /// already linked is not caught here.
        /// </summary>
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

        private void ValidarCampos()
        {
            // A zero CodRegrasPisCofins is accepted when the TAB_RegrasPisCofins navigation object
            // is attached. CodNaturezaOperacao has no such alternative and must be nonzero.
            if (ConversorHelper.Int(this.CodRegrasPisCofins) == 0 && this.TAB_RegrasPisCofins == null) _inconformidades.Add(new RegraInvalida("Regras de Pis/Cofins não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasPisCofinsNaturezaOperacao>(x => x.CodRegrasPisCofins)));
            if (ConversorHelper.Int(this.CodNaturezaOperacao) == 0) _inconformidades.Add(new RegraInvalida("Natureza de Operação não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasPisCofinsNaturezaOperacao>(x => x.CodNaturezaOperacao)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Rows with the same rule and nature pair but a different Cod count as duplicates, and
            // leaving out the row's own Cod keeps a saved row from matching itself. Example: row
            // Cod 5 holds rule 3 with nature 7, so a new row with Cod 0, rule 3 and nature 7
            // matches it and is rejected.
            IQueryable<TAB_RegrasPisCofinsNaturezaOperacao> registrosDuplicados = _db.TAB_RegrasPisCofinsNaturezaOperacao.Where(renat => renat.Cod != Cod && renat.CodRegrasPisCofins == this.CodRegrasPisCofins && renat.CodNaturezaOperacao == this.CodNaturezaOperacao);
            if (registrosDuplicados.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida("Natureza de Operação já foi vinculada com esta regra de Pis/Cofins.",
                    ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasPisCofinsNaturezaOperacao>(x => x.CodNaturezaOperacao)));
            }
        }
    }
}
