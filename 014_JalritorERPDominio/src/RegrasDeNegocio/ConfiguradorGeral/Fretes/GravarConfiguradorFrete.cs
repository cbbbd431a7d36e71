/*
 * Inserts or updates a freight configuration from MV_ConfiguradorFrete: a positive Cod means an
 * edit of the existing row, otherwise a new row is added. The four editable fields are copied, the
 * entity's validation runs for the matching operation, and the entity is attached as modified or
 * added before an optional save.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Fretes.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Fretes
{
    public class GravarConfiguradorFrete
    {
        DataBaseEntities _db;
        public GravarConfiguradorFrete(DataBaseEntities db = null)
        {
            if (db != null)
            {
                this._db = db;
            }
            else
            {
                this._db = new DataBaseEntities();
            }
        }

        public TAB_ConfiguradorFrete Gravar(MV_ConfiguradorFrete mvConfiguradorFrete, bool persisteEntidade)
        {
            var configuradorFrete = new TAB_ConfiguradorFrete();

            var tipoDeValidacao = TipoDeValidacao.Incluir;
            try
            {
                if (mvConfiguradorFrete.Cod > 0)
                {
                    tipoDeValidacao = TipoDeValidacao.Editar;
                    // Find returns an entity the context tracks, so the values copied below are
                    // held there even if validation later throws.
                    configuradorFrete = _db.TAB_ConfiguradorFrete.Find(mvConfiguradorFrete.Cod);
                    if (configuradorFrete == null)
                    {
                        throw new RegraDeNegocioException("Configuração de frete não encontrada.");
                    }
                }

                configuradorFrete.IntervaloInicialValor = mvConfiguradorFrete.IntervaloInicialValor;
                configuradorFrete.IntervaloFinalValor = mvConfiguradorFrete.IntervaloFinalValor;
                configuradorFrete.ValorFrete = mvConfiguradorFrete.ValorFrete;
                configuradorFrete.CodEmpresas = mvConfiguradorFrete.CodEmpresas;

                configuradorFrete.Validar(tipoDeValidacao, _db);

                if (mvConfiguradorFrete.Cod > 0)
                {
                    // Marking the whole entity Modified makes the update write every column.
                    _db.Entry(configuradorFrete).State = System.Data.Entity.EntityState.Modified;
                }
                else
                {
                    _db.TAB_ConfiguradorFrete.Add(configuradorFrete);
                }

                // When false, the change is only staged in the context and the caller must call
                // SaveChanges.
                if (persisteEntidade)
                {
                    _db.SaveChanges();
                }

                return configuradorFrete;

            }
            catch (RegraDeNegocioException ex)
            {
                // Business rule errors are rethrown with the same message and the original as
                // inner exception; other exceptions pass through unwrapped.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
