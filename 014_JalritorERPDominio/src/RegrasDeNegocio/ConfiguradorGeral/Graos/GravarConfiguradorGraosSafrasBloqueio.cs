/*
 * Inserts or updates a harvest-block setting from the ConfiguradorGraosSafrasBloqueio input. When
 * Edit is true, the row with that Cod is loaded and must exist. Otherwise a new entity is created,
 * and the input Cod is ignored. Both paths copy CodEmpresas and Safra and then call Validar with
 * the matching operation type. Next they either mark the entity Modified or add it to the set. The
 * save happens only when PersisteEntidade is true, and the entity is returned either way. A
 * business-rule exception is rethrown with the same message, and other exceptions pass through
 * unchanged.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Graos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Graos
{
    public class GravarConfiguradorGraosSafrasBloqueio
    {
        DataBaseEntities db;
        public GravarConfiguradorGraosSafrasBloqueio(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }
        public TAB_ConfiguradorGraosSafrasBloqueio Gravar(ConfiguradorGraosSafrasBloqueio configurador, bool PersisteEntidade)
        {
            try
            {
                TAB_ConfiguradorGraosSafrasBloqueio tAB_ConfiguradorGraosSafrasBloqueio = new TAB_ConfiguradorGraosSafrasBloqueio();
                TipoDeValidacao tipoValidacao = TipoDeValidacao.Inserir;
                if (configurador.Edit)
                {
                    // The row that Find returns is already tracked, so the fields set below change
                    // that same instance.
                    tAB_ConfiguradorGraosSafrasBloqueio = db.TAB_ConfiguradorGraosSafrasBloqueio.Find(configurador.Cod);
                    if (tAB_ConfiguradorGraosSafrasBloqueio == null)
                        throw new RegraDeNegocioException("Configuração de Safra para bloqueio não encontrada");

                    tipoValidacao = TipoDeValidacao.Alterar;
                }

                tAB_ConfiguradorGraosSafrasBloqueio.CodEmpresas = configurador.CodEmpresas;
                tAB_ConfiguradorGraosSafrasBloqueio.Safra = configurador.Safra;

                // Validation runs after the fields are assigned, so it checks the new values.
                tAB_ConfiguradorGraosSafrasBloqueio.Validar(tipoValidacao);

                if (configurador.Edit)
                    db.Entry(tAB_ConfiguradorGraosSafrasBloqueio).State = EntityState.Modified;
                else
                    db.TAB_ConfiguradorGraosSafrasBloqueio.Add(tAB_ConfiguradorGraosSafrasBloqueio);

                if (PersisteEntidade)
                    db.SaveChanges();
                return tAB_ConfiguradorGraosSafrasBloqueio;
            }
            catch (RegraDeNegocioException e)
            {
                // This wraps the original exception as the inner exception and keeps its message
                // for the caller.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
