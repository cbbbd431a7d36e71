/*
 * Validation rules for a client's application site: the description, coordinates and integration
 * fields, plus a delete guard against linked agronomic prescriptions. Validar stores the
 * validation type and context in the inherited _tipoDeValidacao and _db, runs the inherited
 * Validar(), then writes an audit entry. The insert and update hooks first turn zero or blank
 * optional fields into null, then copy the results of ValidaCampos into _inconformidades. The
 * delete hook checks for prescriptions that use this site. _db must be set before ValidaCampos or
 * the delete check runs, because both query it.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.Collections.Generic;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
    using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
    using Jalritor.Util.UI;
    using Jalritor.Util;
    using System.Data.Entity;
    using System.Linq;

    public class TAB_ClientesLocaisAplicacao : EntidadeRN, IEntidade
    {
        /// <summary>
        /// Sets _tipoDeValidacao and _db before calling the inherited Validar(), because the hooks
        /// below read _db. The audit entry is written only if that call returns. Its text says
        /// "Excluiu" when auditoriaAcao is Excluiu and "Gravou" for any other action.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            this._tipoDeValidacao = tipoDeValidacao;
            this._db = db;
            this.Validar();

            new Auditoria(_db).Gravar(this.auditoriaAcao, string.Format("{0} Local de Aplicação [{1}] para o cliente [{2}].",
                                    this.auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou", this.Cod.ToString(), this.CodClientes.ToString()),
                                    "Local Aplicação Cliente", this.Cod.ToString(), "");
        }

        protected override void ValidarAoIncluir()
        {
            // Normalization must come before the field checks. After it, an integration code of 0
            // becomes null, so the HasValue test in ValidaCampos treats it as missing.
            this.AjustarCampos();
            this.ValidarCampos();
        }
        protected override void ValidarAoAtualizar()
        {
            this.AjustarCampos();
            this.ValidarCampos();
        }
        protected override void ValidarAoCancelar()
        {
        }
        protected override void ValidarAoExcluir()
        {
            // Deletion applies no field rules; it only checks for records that still reference
            // this site.
            ValidaVinculosExistentes();
        }

        /// <summary>
        /// Turns zero or blank placeholders into null so that optional keys and integration fields
        /// are stored as absent. For example, a CodClientesInscricoes of 0 becomes null instead of
        /// a reference to key 0.
        /// </summary>
        private void AjustarCampos()
        {
            if (this.CodClientesInscricoes == 0)
                this.CodClientesInscricoes = null;

            if (this.TipoIntegracao == (TipoIntegracao)0)
                this.TipoIntegracao = null;

            if (this.CodigoIntegracao == 0)
                this.CodigoIntegracao = null;

            if (string.IsNullOrWhiteSpace(this.DescricaoIntegracao))
                this.DescricaoIntegracao = null;
        }
        /// <summary>
        /// Appends the results of ValidaCampos to the shared _inconformidades list. ValidaCampos
        /// builds a fresh list and does not touch the shared one, so it can also be called alone.
        /// </summary>
        private void ValidarCampos()
        {
            IList<RegraInvalida> inconformidades = this.ValidaCampos();
            foreach (var inconformidade in inconformidades)
            {
                this._inconformidades.Add(inconformidade);
            }
        }

        /// <summary>
        /// Returns the broken rules without changing the entity; an empty list means every field
        /// passes. Called on its own, it sees values that AjustarCampos has not normalized, so a
        /// CodigoIntegracao of 0 counts as informed.
        /// </summary>
        public IList<RegraInvalida> ValidaCampos()
        {
            IList<RegraInvalida> inconformidades = new List<RegraInvalida>();

            // The client counts as present either through its key or through an attached
            // TAB_Clientes, so a client that has not been saved yet (key 0) still passes.
            if (this.CodClientes == 0 && this.TAB_Clientes == null)
                inconformidades.Add(new RegraInvalida("O Cliente precisa estar gravado para adicionar um local de aplicação.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ClientesInscricoes>(x => x.CodClientes)));

            // A blank Descricao gives only the "not informed" error, because the length limit is
            // checked only when there is text.
            if (string.IsNullOrWhiteSpace(this.Descricao))
                inconformidades.Add(new RegraInvalida("Descrição não informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ClientesLocaisAplicacao>(x => x.Descricao)));
            else if (this.Descricao.Length > 100)
                inconformidades.Add(new RegraInvalida("Descrição deve conter no máximo 100 caracteres.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ClientesLocaisAplicacao>(x => x.Descricao)));

            // Latitude is optional, but when given it must be at most 12 characters and end with a
            // hemisphere letter, checked case-sensitively. "23.5S" passes and "23.5s" fails. A
            // 13-character value ending in "N" reports only the length error.
            if (!string.IsNullOrWhiteSpace(this.Latitude))
            {
                if (this.Latitude.Length > 12)
                    inconformidades.Add(new RegraInvalida("Latitude deve conter no máximo 12 caracteres.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ClientesLocaisAplicacao>(x => x.Latitude)));

                if (!this.Latitude.EndsWith("N") && !this.Latitude.EndsWith("S"))
                    inconformidades.Add(new RegraInvalida("Ponto cardeal para latitude não informado ou diferente de 'N' e 'S'.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ClientesLocaisAplicacao>(x => x.Latitude)));
            }

            // The same rule applies to longitude with "W" or "E": "46.6W" passes, and "46.6" fails
            // the hemisphere check.
            if (!string.IsNullOrWhiteSpace(this.Longitude))
            {
                if (this.Longitude.Length > 12)
                    inconformidades.Add(new RegraInvalida("Longitude deve conter no máximo 12 caracteres.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ClientesLocaisAplicacao>(x => x.Longitude)));

                if (!this.Longitude.EndsWith("W") && !this.Longitude.EndsWith("E"))
                    inconformidades.Add(new RegraInvalida("Ponto cardeal para longitude não informado ou diferente de 'W' e 'E'.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ClientesLocaisAplicacao>(x => x.Longitude)));
            }

            // The comparison is lifted over the nullable enum, so a null TipoIntegracao is never
            // greater than 0 and skips this rule. Every set type except SIDAGO requires a code.
            if (this.TipoIntegracao > (TipoIntegracao)0 && !this.CodigoIntegracao.HasValue && this.TipoIntegracao != RegrasDeNegocio.Agrotoxicos.Enumerados.TipoIntegracao.SIDAGO)
                inconformidades.Add(new RegraInvalida("Código de Integração não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ClientesLocaisAplicacao>(x => x.CodigoIntegracao)));

            // For SIDAGO, the inscription is required only when the client has at least one
            // inscription on file. The query takes the first row for CodClientes; if there is
            // none, no error is added. The lookup uses CodClientes, so a client known only through
            // TAB_Clientes with key 0 is looked up by 0.
            if (this.TipoIntegracao == RegrasDeNegocio.Agrotoxicos.Enumerados.TipoIntegracao.SIDAGO && !this.CodClientesInscricoes.HasValue)
            {
                TAB_ClientesInscricoes endereco = _db.TAB_ClientesInscricoes
                                                    .Where(x => x.CodClientes == this.CodClientes)
                                                    .FirstOrDefault();

                if (endereco != null)
                    inconformidades.Add(new RegraInvalida("Inscrição estadual não informada.",
                        Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ClientesLocaisAplicacao>(x => x.CodClientesInscricoes)));
            }

            return inconformidades;
        }

        /// <summary>
        /// Blocks deletion when any agronomic prescription references this site's Cod. The message
        /// tells the user to deactivate the site instead.
        /// </summary>
        private void ValidaVinculosExistentes()
        {
            var receitasVinculadas = _db.agrotoxico_TAB_ReceitaAgronomica
                              .Where(receitas => receitas.CodClientesLocaisAplicacao == this.Cod)
                              .Select(receitas => receitas.CodClientesLocaisAplicacao);

            // Count() runs a count query on the database, and any result above zero adds the
            // error.
            if (receitasVinculadas.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida(
                    string.Format("Existem receitas vinculadas a este local de aplicação. Não é possível realizar a exclusão, apenas a inativação."),
                    Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ClientesLocaisAplicacao>(x => x.Cod)));
            }
        }

        public TAB_ClientesLocaisAplicacao()
        {
            // Starts the prescriptions collection empty so it is not null on a new instance.
            this.agrotoxico_TAB_ReceitaAgronomica = new HashSet<agrotoxico_TAB_ReceitaAgronomica>();
        }

        public int Cod { get; set; }
        public int CodClientes { get; set; }
        public string Descricao { get; set; }
        public Nullable<int> CodClientesInscricoes { get; set; }
        public string Latitude { get; set; }
        public string Longitude { get; set; }
        public Nullable<TipoIntegracao> TipoIntegracao { get; set; }
        public Nullable<int> CodigoIntegracao { get; set; }
        public string DescricaoIntegracao { get; set; }
        public bool Ativo { get; set; }

        public virtual TAB_Clientes TAB_Clientes { get; set; }
        public virtual TAB_ClientesInscricoes TAB_ClientesInscricoes { get; set; }
        public virtual ICollection<agrotoxico_TAB_ReceitaAgronomica> agrotoxico_TAB_ReceitaAgronomica { get; set; }
    }
}
