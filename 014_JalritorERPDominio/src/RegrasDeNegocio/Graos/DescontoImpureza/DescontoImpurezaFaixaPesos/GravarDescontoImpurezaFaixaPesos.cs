/*
 * Inserts or updates one weight-range row of an impurity discount through an Entity Framework
 * context. Gravar chooses update when the incoming Cod is positive, loading the row by key, and
 * insert otherwise. It then copies every field from the model onto the row and runs the row's own
 * Validar with the chosen mode and the shared context. Finally it marks the row Modified or adds
 * it. Saving is optional, so several calls can share one context and be committed by a single
 * SaveChanges.
 */
using System.Data.Entity;
using Jalritor.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza.DescontoImpurezaFaixaPesos.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza.DescontoImpurezaFaixaPesos
{
    public sealed class GravarDescontoImpurezaFaixaPesos
    {
        private readonly DataBaseEntities _db;

        public GravarDescontoImpurezaFaixaPesos(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }

        public TAB_DescontosImpurezasFaixaPesos Gravar(MV_DescontoImpurezaFaixaPesos mvDescontoImpurezaFaixaPesos, bool persisteEntidade = true)
        {
            var tipoValidacao = TipoDeValidacao.Inclusao;
            var tabDescontosImpurezasFaixaPesos = new TAB_DescontosImpurezasFaixaPesos();

            if (mvDescontoImpurezaFaixaPesos.Cod > 0)
            {
                tabDescontosImpurezasFaixaPesos = _db.TAB_DescontosImpurezasFaixaPesos.Find(mvDescontoImpurezaFaixaPesos.Cod);
                // The helper always throws, so a missing row never reaches the field copies below.
                if (tabDescontosImpurezasFaixaPesos == null)
                    ExceptionDescontoImpurezaFaixaPesosNaoEncontrado();
                tipoValidacao = TipoDeValidacao.Alteracao;
            }

            tabDescontosImpurezasFaixaPesos.Cod = mvDescontoImpurezaFaixaPesos.Cod;
            tabDescontosImpurezasFaixaPesos.PesoInicial = mvDescontoImpurezaFaixaPesos.PesoInicial;
            tabDescontosImpurezasFaixaPesos.PesoFinal = mvDescontoImpurezaFaixaPesos.PesoFinal;
            tabDescontosImpurezasFaixaPesos.PercentualDesconto = mvDescontoImpurezaFaixaPesos.PercentualDesconto;
            tabDescontosImpurezasFaixaPesos.CodDescontoImpureza = mvDescontoImpurezaFaixaPesos.CodDescontoImpureza;

            // If Validar throws, a new row has not yet been added to the context.
            tabDescontosImpurezasFaixaPesos.Validar(tipoValidacao, _db);
            if (tipoValidacao.Equals(TipoDeValidacao.Alteracao))
                _db.Entry(tabDescontosImpurezasFaixaPesos).State = EntityState.Modified;
            else
                _db.TAB_DescontosImpurezasFaixaPesos.Add(tabDescontosImpurezasFaixaPesos);

            if (persisteEntidade)
                _db.SaveChanges();

            return tabDescontosImpurezasFaixaPesos;
        }

        private void ExceptionDescontoImpurezaFaixaPesosNaoEncontrado()
        {
            throw new RegraDeNegocioException("Desconto Impureza não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
        }
    }
}
