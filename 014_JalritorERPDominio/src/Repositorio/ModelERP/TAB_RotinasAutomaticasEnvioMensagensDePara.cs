/*
 * Holds De-Para entries that pair a tag value with a template component name for one sending
 * routine, and validates them before saving. Validar stores the validation type and context, calls
 * the inherited Validar(), and then writes an audit entry naming Cod and NomeComponente. Only
 * inclusion runs the duplicate check against rows already in _db; update and deletion add no
 * checks of their own.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_RotinasAutomaticasEnvioMensagensDePara : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            new Auditoria(_db).Gravar(
                auditoriaAcao,
                string.Format("{0} Rotina Envio Mensagens [{1} - {2}]",
                    auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou",
                    Cod.ToString(),
                    NomeComponente),
                "RotinaEnvioMensagens",
                Cod.ToString(),
                string.Empty,
                false);
        }

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
            // Runs on inclusion only. Updates skip it, so an edited row is never compared against
            // the stored rows.
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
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

        /// <summary>
        /// A row for the same routine that matches either NomeComponente or ValorTag counts as a
        /// duplicate. Both fields do not have to match.
        /// </summary>
        private void ValidarRegistroDuplicado()
        {
            // The query is built from two filters and sent once by Any(), so only an existence
            // test reaches the database. Scoping by CodRotinasAutomaticasEnvioMensagens keeps
            // other routines' mappings out of the comparison.
            var tabRotinasEnvioMensagensDePara = _db.TAB_RotinasAutomaticasEnvioMensagensDePara
                .Where(x => x.CodRotinasAutomaticasEnvioMensagens == CodRotinasAutomaticasEnvioMensagens)
                .AsQueryable();

            tabRotinasEnvioMensagensDePara = tabRotinasEnvioMensagensDePara
                .Where(x => x.NomeComponente == NomeComponente ||
                            x.ValorTag == ValorTag);

            if (tabRotinasEnvioMensagensDePara.Any())
            {
                // The error is attached to ValorTag even when it was NomeComponente that matched.
                _inconformidades.Add(new RegraInvalida("Já existe uma configuração 'De -> Para' com essas informações.",
                    ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagensDePara>(x => x.ValorTag)));
            }
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }

        public string ValorTag { get; set; }

        public string NomeComponente { get; set; }

        /// <summary>
        /// Key of the owning routine, used to scope the duplicate check.
        /// </summary>
        public int CodRotinasAutomaticasEnvioMensagens { get; set; }

        public TAB_RotinasAutomaticasEnvioMensagens TAB_RotinasAutomaticasEnvioMensagens { get; set; }

        public int CodTemplatesMensagensComponentes { get; set; }

        public TAB_TemplatesMensagensComponentes TAB_TemplatesMensagensComponentes { get; set; }
    }
}
