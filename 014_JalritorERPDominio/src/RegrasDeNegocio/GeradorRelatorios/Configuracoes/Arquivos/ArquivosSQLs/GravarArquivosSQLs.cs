/*
 * Inserts one link between a report file and an SQL definition from a view model, validating it
 * for insertion before adding it to the context and saving only when persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos.ArquivosSQLs.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos.ArquivosSQLs
{
    public class GravarArquivosSQLs
    {
        private DataBaseEntities _db;

        public GravarArquivosSQLs(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Gravar(MV_ArquivosSQLs mvArquivosSQls, bool persisteEntidade)
        {
            try
            {
                //Preenche as propriedades do model
                var _tabDefinicoesSQL = new TAB_GeradorRelatoriosArquivosSQLs();

                // Only the two foreign keys are copied; the model's Cod and DefinicoesSQLs are
                // ignored, so this always creates a new row rather than updating one.
                _tabDefinicoesSQL.CodGeradorRelatoriosArquivos = mvArquivosSQls.CodGeradorRelatoriosArquivos;
                _tabDefinicoesSQL.CodGeradorRelatoriosSQLs = mvArquivosSQls.CodGeradorRelatoriosSQLs;

                _tabDefinicoesSQL.Validar(TipoDeValidacao.Insercao, _db);

                _db.TAB_GeradorRelatoriosArquivosSQLs.Add(_tabDefinicoesSQL);

                if (persisteEntidade)
                    _db.SaveChanges();
            }

            catch (RegraDeNegocioException ex)
            {               
                // Rethrows business-rule failures with the same message and the original as inner
                // exception; other exceptions pass through unwrapped.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
