/*
 * Validates a quotation record before it is included or updated. The public Validar stores the
 * validation type and data context in inherited fields, then calls the base Validar. On include
 * and update, a currency must be given and the company code is normalized. Cancel and delete add
 * no checks.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_Cotacoes : EntidadeRN, IEntidade
    {
        public TAB_Cotacoes() { }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
            AjustarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
            AjustarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir() { }

        private void ValidarCampos()
        {
            // A currency code of 0 is recorded as a violation under the CodMoedas property name,
            // so the message can be tied to that field.
            if (this.CodMoedas == 0) _inconformidades.Add(new RegraInvalida(string.Format("Moeda não informada."), ReflectionHelper.RecuperaNomeDaPropriedade<TAB_Cotacoes>(x => x.CodMoedas)));
        }

        private void ValidarRegistroDuplicado()
        {

        }
        /// <summary>
        /// Runs after the field check. A company code of 0 becomes null, so the record is stored
        /// with no company instead of pointing at company 0.
        /// </summary>
        private void AjustarCampos() { if (this.CodEmpresas == 0) this.CodEmpresas = null; }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int? CodMoedas { get; set; }
        public int? CodEmpresas { get; set; }
        public decimal? Valor { get; set; }
        public System.DateTime? Data { get; set; }

        public virtual TAB_Moedas TAB_Moedas { get; set; }
        public virtual TAB_Empresas TAB_Empresas { get; set; }
    }
}
