/*
 * Holds a Mapa Resumo: the daily totals of one ECF for a movement date, with Redução Z counters,
 * tax-split values and the state of sending it to the tax authority. Its per-rate lines are held
 * in TAB_MapaResumoAliquotas. Validar stores the validation type and context, runs the
 * parameterless Validar and writes an audit entry keyed by Cod. Include and update check the
 * company, the ECF and the Redução Z number, then reject a second map for the same ECF and day.
 * Delete is refused while rate lines exist.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    public class paf_TAB_MapaResumo : EntidadeRN, IEntidade
    {
        /// <summary>
        /// _db is set before Validar because the duplicate check queries it.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            new Jalritor.ERP.Dominio.RegrasDeNegocio.Auditoria(_db).Gravar(
                auditoriaAcao, string.Format("{0} Mapa Resumo. [{1}]", auditoriaAcao == Jalritor.ERP.Dominio.RegrasDeNegocio.Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou", Cod.ToString()), "Mapa Resumo", Cod.ToString(), string.Empty, false);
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
            // Relies on the constructor's empty set: a new map has a Count() of 0 and can be
            // deleted, but a map with even one rate line is blocked.
            if (TAB_MapaResumoAliquotas.Count() > 0)
                _inconformidades.Add(new RegraInvalida("Existem Alíquotas vinculadas à este Mapa Resumo. Não é possível excluir este Mapa Resumo."));
        }

        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
            // Either the key or the attached TAB_Empresas object satisfies this check; the same
            // holds for CodECF and TAB_ECF below.
            if (CodEmpresas == 0 && TAB_Empresas == null)
                _inconformidades.Add(new RegraInvalida("Empresa não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<paf_TAB_MapaResumo>(x => x.CodEmpresas)));

            if (CodECF == 0 && TAB_ECF == null)
                _inconformidades.Add(new RegraInvalida("ECF não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<paf_TAB_MapaResumo>(x => x.CodECF)));

            // NumeroReducaoZ is a plain int, so 0 is the only value read as missing; negative
            // numbers are not rejected here.
            if (NumeroReducaoZ == 0)
                _inconformidades.Add(new RegraInvalida("Número da Redução Z não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<paf_TAB_MapaResumo>(x => x.NumeroReducaoZ)));

        }

        private void ValidarRegistroDuplicado()
        {
            // Another map (different Cod) with the same CodECF and an equal DataMovimentoECF
            // counts as a duplicate. Equality is on the whole DateTime, so 10:00 and 00:00 on the
            // same day do not match.
            var queryTAB_MapaResumo = _db.paf_TAB_MapaResumos.Where(mapa => mapa.Cod != Cod && mapa.CodECF == CodECF && mapa.DataMovimentoECF == DataMovimentoECF);
            if (queryTAB_MapaResumo.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida(string.Format("Já existe um Mapa Resumo do ECF {0} para o dia {1}.", CodECF, FormatHelper.Data(DataMovimentoECF)), ReflectionHelper.RecuperaNomeDaPropriedade<paf_TAB_MapaResumo>(x => x.CodECF)));
                // This second entry has an empty message and only names DataMovimentoECF, so both
                // the ECF and the date fields are tied to the single conflict message above.
                _inconformidades.Add(new RegraInvalida(string.Empty, ReflectionHelper.RecuperaNomeDaPropriedade<paf_TAB_MapaResumo>(x => x.DataMovimentoECF)));
            }
        }

        public paf_TAB_MapaResumo()
        {
            // Starts the rate-line collection empty so ValidarAoExcluir can count it on a new map.
            this.TAB_MapaResumoAliquotas = new HashSet<paf_TAB_MapaResumoAliquotas>();
        }

        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int Ordem { get; set; }
        public Nullable<decimal> ValorAcrescimos { get; set; }
        public Nullable<decimal> ValorCancelamentos { get; set; }
        public Nullable<int> ContadorOrdemOperacao { get; set; }
        public int NumeroReducaoZ { get; set; }
        public Nullable<int> ContadorReinicioOperacao { get; set; }
        public Nullable<int> COOFinal { get; set; }
        public Nullable<int> COOInicial { get; set; }
        public Nullable<System.DateTime> DataEmissaoReducaoZ { get; set; }
        public Nullable<System.TimeSpan> HoraEmissaoReducaoZ { get; set; }
        /// <summary>
        /// This date is non-nullable and not checked in ValidarCampos, so an unset value stays
        /// default(DateTime) and is still compared in the duplicate check.
        /// </summary>
        public System.DateTime DataMovimentoECF { get; set; }
        public Nullable<decimal> ValorDescontos { get; set; }
        public Nullable<System.DateTime> DataInsercao { get; set; }
        public Nullable<decimal> GTFinal { get; set; }
        public Nullable<decimal> ValorIsentos { get; set; }
        public Nullable<decimal> ValorAcrescimosISSQN { get; set; }
        public Nullable<decimal> ValorCancelamentosISSQN { get; set; }
        public Nullable<decimal> ValorDescontosISSQN { get; set; }
        public Nullable<decimal> ValorIsentoISSQN { get; set; }
        public Nullable<decimal> ValorNaoIncidenciaISSQN { get; set; }
        public Nullable<decimal> ValorSubstituicaoTributariaISSQN { get; set; }
        public Nullable<int> NumeroMapa { get; set; }
        public Nullable<decimal> ValorNaoIncidencia { get; set; }
        public Nullable<decimal> ValorOperacoesNaoFiscais { get; set; }
        public Nullable<decimal> ValorSubstituicaoTributaria { get; set; }
        public Nullable<decimal> VendaBrutaDia { get; set; }
        public int CodECF { get; set; }
        public Nullable<System.DateTime> DataEnvioFisco { get; set; }
        public string ArquivoBlocoXReducaoZ { get; set; }
        public string NomeArquivoMapaResumo { get; set; }
        public string NumeroRecibo { get; set; }
        public string MensagemRetorno { get; set; }
        public StatusEnvioMapaResumo StatusEnvio { get; set; }
    
        public virtual paf_TAB_ECF TAB_ECF { get; set; }
        public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Empresas TAB_Empresas { get; set; }
        public virtual ICollection<paf_TAB_MapaResumoAliquotas> TAB_MapaResumoAliquotas { get; set; }
    }
}
