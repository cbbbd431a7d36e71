/*
 * Inserts or updates one missing-item record from an ItensFaltantes input. Edit chooses the path:
 * false builds a new TAB_ComprasItensFaltantes, and true loads the existing row by Cod. Either way
 * the same fields are copied and validated with the matching TipoDeValidacao. The entity is then
 * added or marked modified, and it is saved only when PersisteEntidade is true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.ItensFaltantes.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.ItensFaltantes
{
    public class GravarItensFaltantes
    {
        private DataBaseEntities db;

        public GravarItensFaltantes(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public TAB_ComprasItensFaltantes Gravar(Entidades.ItensFaltantes ItensFaltantes, bool PersisteEntidade)
        {
            try
            {
                // Starts as a new entity and is replaced by the tracked row on edit.
                var itensFaltantes = new TAB_ComprasItensFaltantes();
                var tipoDeValidacao = TipoDeValidacao.Insert;
                if (ItensFaltantes.Edit)
                {
                    itensFaltantes = this.db.TAB_ComprasItensFaltantes.Find(ItensFaltantes.Cod);
                    if (itensFaltantes == null)
                        throw new RegraDeNegocioException("Item não encontrado");

                    tipoDeValidacao = TipoDeValidacao.Update;
                }

                // Only these six fields are copied; Unidade, Custo and CodProdutosGrupos from the
                // input are not written here.
                itensFaltantes.CodEmpresas = ItensFaltantes.CodEmpresas;
                itensFaltantes.CodProdutos = ItensFaltantes.CodProdutos;
                itensFaltantes.CodProdutosGradeTipo = ItensFaltantes.CodProdutosGradeTipo;
                itensFaltantes.CodUsuarios = ItensFaltantes.CodUsuarios;
                itensFaltantes.DescricaoProduto = ItensFaltantes.DescricaoProduto;
                itensFaltantes.Quantidade = ItensFaltantes.Quantidade;

                // Runs after the copy so validation sees the new values, and before Add, so a
                // rejected insert never enters the context.
                itensFaltantes.Validar(tipoDeValidacao, db);

                if (ItensFaltantes.Edit)
                    this.db.Entry(itensFaltantes).State = EntityState.Modified;
                else
                    this.db.TAB_ComprasItensFaltantes.Add(itensFaltantes);

                // With false, the change stays pending in the context until a caller sharing it
                // calls SaveChanges.
                if (PersisteEntidade)
                    this.db.SaveChanges();

                return itensFaltantes;
            }
            catch (RegraDeNegocioException ex)
            {
                // A business-rule error is rethrown as a new RegraDeNegocioException with the same
                // message and the original as inner exception. Other exceptions pass through
                // unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

    }
}
