/*
 * Returns a deferred query of the integrations belonging to one diagnostic, ordered by integration
 * type and then by code. An unknown diagnostic code yields an empty sequence, not an error.
 */
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Diagnosticos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Diagnosticos
{
    public class ConsultarDiagnosticosIntegracoes
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A null argument makes the class open its own context; passing one shares it with the
        /// caller.
        /// </summary>
        public ConsultarDiagnosticosIntegracoes(DataBaseEntities db = null)
        {
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }

        public IQueryable<DiagnosticosIntegracoes> CarregarDados(int codDiagnosticos)
        {
            // When Descricao is null the code text is used instead, so every listed integration
            // has a label; a null description with code "A1" shows "A1".
            IQueryable<DiagnosticosIntegracoes> diagnosticoIntegracao = _db.agrotoxico_TAB_DiagnosticosIntegracoes.Where(integracoes => integracoes.CodDiagnosticos == codDiagnosticos)
                                                      .Select(integracoes => new DiagnosticosIntegracoes()
                                                      {
                                                          Cod = integracoes.Cod,
                                                          CodDiagnosticos = integracoes.CodDiagnosticos,
                                                          TipoIntegracao = integracoes.TipoIntegracao,
                                                          CodigoIntegracao = integracoes.CodigoIntegracao,
                                                          Descricao = (integracoes.Descricao == null ? integracoes.CodigoIntegracao.ToString() : integracoes.Descricao),                                                          
                                                      })
                                                      .OrderBy(x => x.TipoIntegracao).ThenBy(x => x.CodigoIntegracao);

            return diagnosticoIntegracao;
        }
    }
}
