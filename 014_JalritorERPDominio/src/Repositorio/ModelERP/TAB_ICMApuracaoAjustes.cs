/*
 * Stores one adjustment line of an ICMS apuration, linked to its parent through CodICMApuracao.
 * Each line has a code, a description, an optional value, a type and a manual flag, plus a child
 * set of documents. Validar stores the validation type and context and runs base.Validar; unlike
 * the parent entity, it writes no audit entry.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;
using System.Transactions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ICMApuracaoAjustes : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            this._tipoDeValidacao = tipoDeValidacao;
            this._db = db;

            base.Validar();
        }

        public TAB_ICMApuracaoAjustes()
        {
            // Initializes the documents set so the collection is not null on a new instance.
            this.TAB_ICMApuracaoAjustesDocumentos = new HashSet<TAB_ICMApuracaoAjustesDocumentos>();
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodICMApuracao { get; set; }
        public string CodigoAjuste { get; set; }
        public string DescricaoAjuste { get; set; }
        public decimal? ValorAjuste { get; set; }
        public TipoAjusteICMS? TipoAjuste { get; set; }
        public bool? AjusteManual { get; set; }

        public virtual TAB_ICMApuracao TAB_ICMApuracao { get; set; }
        public virtual ICollection<TAB_ICMApuracaoAjustesDocumentos> TAB_ICMApuracaoAjustesDocumentos { get; set; }

        /// <summary>
        /// Both include and update call AjustarCampos and ValidarCampos, whose bodies are empty, so
        /// this class adds no rules of its own.
        /// </summary>
        protected override void ValidarAoIncluir()
        {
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
        }

        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
        }
    }
}
