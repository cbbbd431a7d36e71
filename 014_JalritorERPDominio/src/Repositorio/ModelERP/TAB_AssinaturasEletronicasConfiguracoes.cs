/*
 * Holds an electronic-signature configuration row and validates it before saving. Validar stores
 * the validation type and context in inherited fields, runs the inherited Validar(), and then
 * writes an audit entry keyed by Cod. On insert and update, the hooks first normalise CodEmpresas,
 * then require a Token, then reject a second configuration for the same company. Each problem is
 * added to _inconformidades instead of being thrown. Cancel and delete add no checks.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using Evvavex.Util;
using System.Collections.Generic;
using System.Linq;
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_AssinaturasEletronicasConfiguracoes : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            // _tipoDeValidacao and _db must be set before Validar(), because it takes no arguments
            // and the duplicate check below queries _db.
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
            // The audit text reads "Excluiu" only when auditoriaAcao is the delete action, and
            // "Gravou" for every other action.
            new Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Assinatura Eletrônica Configurações.", "AssinaturasEletronicasConfiguracoes", Cod.ToString(), string.Empty, false);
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

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir() { }

        #region ajustes
        private void AjustarCampos()
        {
            // Turns 0 into null, so "no company" has a single form before the duplicate check
            // compares CodEmpresas; this is why adjusting runs first.
            if (CodEmpresas == 0)
                CodEmpresas = null;
        }
        private void ValidarCampos()
        {
            if (string.IsNullOrEmpty(Token))
                _inconformidades.Add(new RegraInvalida("Token não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_AssinaturasEletronicasConfiguracoes>(x => x.Token)));
        }
        private void ValidarRegistroDuplicado()
        {
            // Another row with the same CodEmpresas counts as a duplicate, and excluding the row's
            // own Cod keeps an update from matching itself. The message names the first
            // conflicting row's Descricao, which is fetched by a second query.
            IQueryable<TAB_AssinaturasEletronicasConfiguracoes> registros = _db.TAB_AssinaturasEletronicasConfiguracoes.Where(conf => conf.Cod != Cod && conf.CodEmpresas == CodEmpresas);
            if (registros.Count() > 0)
                _inconformidades.Add(new RegraInvalida($"Configuração já cadastrada para [{registros.Select(x => x.Descricao).FirstOrDefault()}].", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_AssinaturasEletronicasConfiguracoes>(x => x.Cod)));
        }
        #endregion
        public TAB_AssinaturasEletronicasConfiguracoes()
        {
            this.TAB_AssinaturasEletronicasDePara = new HashSet<TAB_AssinaturasEletronicasDePara>();
            this.TAB_AssinaturasEletronicasConfiguracoesMensagens = new HashSet<TAB_AssinaturasEletronicasConfiguracoesMensagens>();
        }

        public int Cod { get; set; }
        public Nullable<int> CodEmpresas { get; set; }
        public string Descricao { get; set; }
        public string Token { get; set; }

        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual ICollection<TAB_AssinaturasEletronicasDePara> TAB_AssinaturasEletronicasDePara { get; set; }
        public virtual ICollection<TAB_AssinaturasEletronicasConfiguracoesMensagens> TAB_AssinaturasEletronicasConfiguracoesMensagens { get; set; }
    }
}
