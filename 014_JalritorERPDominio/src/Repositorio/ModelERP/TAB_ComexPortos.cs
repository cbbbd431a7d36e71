/*
 * Models a port record used by import/export (Comex) processes and validates it. On insert and
 * update it runs the empty field adjustment, then the required-field and length checks, then a
 * duplicate-description query. On delete it refuses when any process points at the port. Failures
 * go to the inherited _inconformidades list as RegraInvalida entries. The public Validar stores
 * the validation type and database context before the inherited Validar() runs, and the database
 * checks read that context.
 */
using Evvavex.Serialization;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ComexPortos : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        #region Métodos Overrides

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
            // A port counts as in use when any process has it as either its arrival
            // (CodComexPortosChegada) or its embarkation (CodComexPortosEmbarque) port.
            var query = _db.TAB_ComexProcessos.Where(cp => cp.CodComexPortosChegada == Cod || cp.CodComexPortosEmbarque == Cod).Select(cp => cp.Cod);

            // This message names no property, unlike the field and duplicate checks.
            if (query.Any()) _inconformidades.Add(new RegraInvalida($"Porto está vinculado a um processo."));
        }

        #endregion

        #region Cod

        public int Cod { get; set; }

        #endregion Cod

        #region Descricao

        public string Descricao { get; set; }

        #endregion Descricao

        #region UF

        public string UF { get; set; }

        #endregion UF

        #region Tipo

        public TipoComexPorto Tipo { get; set; }

        #endregion Tipo

        #region MensagemNF
        public string MensagemNF { get; set; }
        #endregion MensagemNF

        #region Ativo

        public bool Ativo { get; set; }

        #endregion Ativo

        #region TAB_ComexProcessos

        public virtual System.Collections.Generic.ICollection<TAB_ComexProcessos> TAB_ComexPortos_Embarque { get; set; }

        #endregion TAB_ComexProcessos
        #region TAB_ComexProcessos

        public virtual System.Collections.Generic.ICollection<TAB_ComexProcessos> TAB_ComexPortos_Chegada { get; set; }

        #endregion TAB_ComexProcessos

        #region Validações

        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
            if (string.IsNullOrEmpty(Descricao)) _inconformidades.Add(new RegraInvalida($"Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ComexPortos>(x => x.Descricao)));
            if (string.IsNullOrEmpty(UF)) _inconformidades.Add(new RegraInvalida($"UF não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ComexPortos>(x => x.UF)));
            // A null message passes, because a null length makes the comparison false. Exactly
            // 1000 characters pass and 1001 are flagged.
            if (MensagemNF?.Length > 1000) _inconformidades.Add(new RegraInvalida($"A mensagem da NF deve ter no máximo 1000 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ComexPortos>(x => x.MensagemNF)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Excludes the record's own Cod, so an update that keeps its description does not flag
            // itself. Another port with an equal Descricao is flagged.
            var query = _db.TAB_ComexPortos.Where(c => c.Cod != Cod && c.Descricao.Equals(Descricao));
            if (query.Any())
            {
                _inconformidades.Add(new RegraInvalida($"Porto {Descricao} já cadastrada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ComexPortos>(x => x.Descricao)));
            }
        }

        #endregion Validações
    }
}
