#pragma warning disable CS0809

using System.ComponentModel.DataAnnotations.Schema;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Scheduled expression for a data set. It is checked on insert and update only, and no audit
    /// entry is written.
    /// </summary>
    public class TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir() { }

        private void AjustarCampos()
        {

        }

        private void ValidarCampos()
        {
            // Either the foreign key or the navigation object satisfies this rule, so a parent
            // attached as an object passes even while the code is still zero.
            if (CodRotinasAutomaticasBotrixConjuntoDados == 0 && TAB_RotinasAutomaticasBotrixConjuntoDados == null)
                _inconformidades.Add(new RegraInvalida("Conjundo de dados não informado.", nameof(CodRotinasAutomaticasBotrixConjuntoDados)));

            // A value that holds only whitespace is treated as missing.
            if (string.IsNullOrWhiteSpace(ExpressaoCrontab))
                _inconformidades.Add(new RegraInvalida("Cron Expression não informado.", nameof(ExpressaoCrontab)));
            if (ExpressaoCrontab?.Length > 100)
                _inconformidades.Add(new RegraInvalida("Cron Expression informado não pode conter mais de 100 carecteres.", nameof(ExpressaoCrontab)));
            // ExpressaoExcluir may hold up to 200 characters; FiltroSQLConsulta is not checked
            // here.
            if (ExpressaoExcluir?.Length > 200)
                _inconformidades.Add(new RegraInvalida("Expressão de excluir não pode conter mais de 200 caracteres.", nameof(ExpressaoExcluir)));
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodRotinasAutomaticasBotrixConjuntoDados { get; set; }
        public string ExpressaoCrontab { get; set; }
        public string ExpressaoExcluir { get; set; }
        public string FiltroSQLConsulta { get; set; }       

        public virtual TAB_RotinasAutomaticasBotrixConjuntoDados TAB_RotinasAutomaticasBotrixConjuntoDados { get; set; }
    }
}
