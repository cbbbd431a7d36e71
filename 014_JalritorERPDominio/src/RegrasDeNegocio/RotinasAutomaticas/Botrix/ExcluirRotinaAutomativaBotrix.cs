/*
 * Deletes Botrix data sets and their expressions, then removes the matching Hangfire integration
 * jobs. Deleting a data set removes each child expression through the per-expression method with
 * saving turned off, so one SaveChanges commits everything. Jobs are removed only after that save
 * returns, and only when the Hangfire user exists. A missing row raises RegraDeNegocioException,
 * and each entity's EXCLUIR validation runs before its removal.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Botrix.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;
using ModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Botrix
{
    public class ExcluirRotinaAutomativaBotrix
    {
        private DataBaseEntities _db;

        public ExcluirRotinaAutomativaBotrix(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void ExcluirConjuntoDados(int cod)
        {
            var ent = _db.TAB_RotinasAutomaticasBotrixConjuntoDados.Find(cod);

            if (ent == null)
                throw new RegraDeNegocioException("Conjunto de dados não encontrado para ser excluído.");

            ent.Validar(Util.TipoDeValidacao.EXCLUIR, _db);

            // The expression codes are captured before any removal so the job keys survive the
            // removals below.
            var conjuntoDadosExpressao = ent.TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao.Select(x => x.Cod).ToList();

            // The collection is copied and walked from the end, since removing an expression from
            // the context can change the navigation collection it came from.
            var expressoes = ent.TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao.ToList();
            for (int i = expressoes.Count - 1; i >= 0; i--)
            {
                this.ExcluirConjuntoDadosExpressao(expressoes[i], false);
            }

            _db.TAB_RotinasAutomaticasBotrixConjuntoDados.Remove(ent);

            // One save commits the expressions and the data set together; if it throws, no job is
            // touched.
            _db.SaveChanges();

            // One job per expression code is removed; without the Hangfire user no removal is
            // attempted and no error is raised.
            UsuarioHangfire usuarioHangfire = new UsuarioHangfire(_db);
            if (usuarioHangfire.VerificaUsuarioExiste())
            {
                foreach (var conjuntoDadosExp in conjuntoDadosExpressao)
                {
                    new Hangfire.Jobs(_db).RemoveJobIntegracaoBotrix(conjuntoDadosExp);
                }
            }
        }

        /// <summary>
        /// Find returns null for a missing code, which the overload below turns into
        /// RegraDeNegocioException.
        /// </summary>
        public void ExcluirConjuntoDadosExpressao(int cod, bool persisteEntidade)
        {
            var ent = _db.TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao.Find(cod);
            this.ExcluirConjuntoDadosExpressao(ent, persisteEntidade);
        }

        public void ExcluirConjuntoDadosExpressao(ModelERP.TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao conjuntoDadosExpressao, bool persisteEntidade)
        {
            if (conjuntoDadosExpressao == null)
                throw new RegraDeNegocioException("Expressão do Conjunto de dados não encontrada para ser excluída.");

            conjuntoDadosExpressao.Validar(Util.TipoDeValidacao.EXCLUIR, _db);

            // The code is read before Remove so it is still available for the job removal after
            // saving.
            int cod = conjuntoDadosExpressao.Cod;

            _db.TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao.Remove(conjuntoDadosExpressao);

            // With persisteEntidade false the removal stays pending in the shared context, and the
            // caller must save and remove the job, as ExcluirConjuntoDados does.
            if (persisteEntidade)
            {
                _db.SaveChanges();

                UsuarioHangfire usuarioHangfire = new UsuarioHangfire(_db);
                if (usuarioHangfire.VerificaUsuarioExiste()) new Hangfire.Jobs(_db).RemoveJobIntegracaoBotrix(cod);
            }
        }
    }
}
