/*
 * Creates or updates an application location from an MV_LocaisAplicacao. A positive Cod selects
 * edit mode and loads the existing row, while any other value builds a new one. The fields are
 * then copied, the entity validates itself for the chosen mode, and the row is marked modified or
 * added. Changes are saved unless the caller defers them.
 */
using System.Data.Common;
using System.Data.SqlClient;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.LocaisAplicacao.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.LocaisAplicacao
{
    public class GravarLocaisAplicacao
    {
        private DataBaseEntities _db;

        public GravarLocaisAplicacao(DataBaseEntities db = null)
        {
            _db = db == null ? new DataBaseEntities() : db;
        }

        public void Gravar(MV_LocaisAplicacao mvLocaisAplicacao, bool persisteEntidade = true)
        {
            try
            {
                TAB_ClientesLocaisAplicacao local;
                var tipoValidacao = TipoDeValidacao.Novo;

                // For example, Cod 12 loads row 12 for editing, while Cod 0 creates a row.
                if (mvLocaisAplicacao.Cod > 0)
                {
                    local = _db.TAB_ClientesLocaisAplicacao.Find(mvLocaisAplicacao.Cod);
                    tipoValidacao = TipoDeValidacao.Editar;
                }
                else
                {
                    local = new TAB_ClientesLocaisAplicacao();
                }

                local.CodClientes = mvLocaisAplicacao.CodClientes;
                local.CodClientesInscricoes = mvLocaisAplicacao.CodClientesInscricoes;
                local.Descricao = mvLocaisAplicacao.Descricao;
                local.Latitude = mvLocaisAplicacao.Latitude;
                local.Longitude = mvLocaisAplicacao.Longitude;
                local.TipoIntegracao = mvLocaisAplicacao.TipoIntegracao;
                local.CodigoIntegracao = mvLocaisAplicacao.CodigoIntegracao;
                local.DescricaoIntegracao = mvLocaisAplicacao.DescricaoIntegracao;
                local.Ativo = mvLocaisAplicacao.Ativo;

                // Validation runs after the copy so it checks the incoming values, and before the
                // row is attached.
                local.Validar(tipoValidacao, _db);

                if (tipoValidacao == TipoDeValidacao.Editar)
                    _db.Entry(local).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_ClientesLocaisAplicacao.Add(local);

                // When false, the change is only tracked in _db, so it is written only if the
                // caller later calls SaveChanges on this same context.
                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                // The message is kept and the caught exception is set as the inner one; other
                // exception types pass through untouched.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
