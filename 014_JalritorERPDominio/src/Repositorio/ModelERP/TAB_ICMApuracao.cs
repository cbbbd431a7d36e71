/*
 * Holds one monthly ICMS apuration per company, identified by CodEmpresas and AnoMes, with its
 * debit, credit, adjustment and balance totals and a child set of adjustments. Callers pass a
 * validation type and a DataBaseEntities context to Validar, which stores both, runs base.Validar
 * and then writes an audit entry. On include and update, the hooks require a nonzero AnoMes and
 * reject a second row for the same company and month. Cancel and delete add no checks of their
 * own.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ICMApuracao : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            this._tipoDeValidacao = tipoDeValidacao;
            this._db = db;

            base.Validar();

            // Formats AnoMes as year/month by splitting after the fourth digit. For example,
            // 202403 becomes "2024" + "/" + "03" = "2024/03". Substring(0, 4) needs at least four
            // digits.
            string anoMes = (this.AnoMes.ToString().Substring(0, 4) + "/" + this.AnoMes.ToString().Substring(4)).ToString();

            Auditoria auditoria = new Auditoria(this._db);
            // Runs after base.Validar returns. The action word is "Excluiu" for deletions and
            // "Gravou" otherwise, and the entry is keyed by Cod under "ICMApuracao".
            auditoria.Gravar(this.auditoriaAcao, $"{(this.auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Apuração ICMS [{this.Cod.ToString()}, {this.Cod}, Ano mês {anoMes}]", "ICMApuracao", this.Cod.ToString());
        }

        public TAB_ICMApuracao()
        {
            // Starts with an empty adjustments set so the navigation collection is not null on a
            // new instance.
            this.TAB_ICMApuracaoAjustes = new HashSet<TAB_ICMApuracaoAjustes>();
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int AnoMes { get; set; }
        public decimal ValorTotalDebitos { get; set; }
        public decimal ValorAjustesDebitos { get; set; }
        public decimal ValorTotalAjutesDebitos { get; set; }
        public decimal ValorEstornosCreditos { get; set; }
        public decimal ValorTotalCreditos { get; set; }
        public decimal ValorAjustesCreditos { get; set; }
        public decimal ValorTotalAjustesCreditos { get; set; }
        public decimal ValorEstornosDebitos { get; set; }
        public decimal ValorSaldoCredorAnterior { get; set; }
        public decimal ValorSaldoDevedorApurado { get; set; }
        public decimal ValorTotalDeducoes { get; set; }
        public decimal ValorIcmsRecolher { get; set; }
        public decimal ValorSaldoCredorTransportar { get; set; }
        public decimal ValorDebitoExtraApuracao { get; set; }
        public decimal? ValorSaldoDevedorTransportar { get; set; }

        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual ICollection<TAB_ICMApuracaoAjustes> TAB_ICMApuracaoAjustes { get; set; }

        protected override void ValidarAoIncluir()
        {
            this.AjustarCampos();
            this.ValidarCampos();
            this.ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            this.AjustarCampos();
            this.ValidarCampos();
            this.ValidarRegistroDuplicado();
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
            // An AnoMes of 0, the int default, is treated as not informed.
            if (ConversorHelper.Int(this.AnoMes) == 0)
                this._inconformidades.Add(new RegraInvalida("Ano Mês não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ICMSTApuracao>(x => x.AnoMes)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Matches other rows of the same company and month. Excluding this row's own Cod keeps
            // an update from counting itself as a duplicate.
            var q = this._db.TAB_ICMApuracao.Where(c => c.Cod != this.Cod && c.CodEmpresas == CodEmpresas && c.AnoMes == this.AnoMes);
            if (q.Count() > 0)
            {
                this._inconformidades.Add(new RegraInvalida($"Apuração ICMS do Mês {this.AnoMes}, Empresa {this.CodEmpresas}, já lançada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ICMApuracao>(x => x.AnoMes)));
            }
        }
    }
}
