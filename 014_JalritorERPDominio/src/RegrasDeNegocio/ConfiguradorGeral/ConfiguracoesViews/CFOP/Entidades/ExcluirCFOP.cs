/*
 * Deletes one CFOP configuration row by key: it looks the row up, rejects a missing one with a
 * business-rule exception, runs the entity's delete validation, then removes the row and saves at
 * once.
 */
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using ModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.ConfiguracoesViews.CFOP.Entidades
{
    public class ExcluirCFOP
    {
        DataBaseEntities db;

        /// <summary>
        /// Construtor da classe.
        /// </summary>
        /// <param name="db">Contexto de entities.</param>
        public ExcluirCFOP(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Excluir os dados de um CFOP.
        /// </summary>
        /// <param name="cod">Código do CFOP.</param>
        public void Excluir(int cod)
        {
            ModelERP.TAB_ConfiguracaoIntegracaoCFOPViews cfop = db.TAB_ConfiguracaoIntegracaoCFOPViews.Find(cod);
            if (cfop == null)
                throw new RegraDeNegocioException("O CFOP não foi encontrado.");

            // Validation runs before Remove, so if it throws nothing is removed and SaveChanges is
            // not reached.
            cfop.Validar(Util.TipoDeValidacao.Delete, db);

            db.TAB_ConfiguracaoIntegracaoCFOPViews.Remove(cfop);
            // Saving here commits every pending change on the context, including any left by other
            // classes sharing it.
            db.SaveChanges();
        }
    }
}
