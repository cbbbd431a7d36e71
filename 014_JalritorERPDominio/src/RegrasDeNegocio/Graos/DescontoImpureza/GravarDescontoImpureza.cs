/*
 * Inserts or updates an impurity discount from its view model. A positive Cod loads the existing
 * row and validates it as an edit; any other Cod creates a new row and validates it as an insert.
 * The four stored fields are copied and the entity's Validar runs. The row is then either marked
 * Modified or added, before an optional save.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza.Enumerados;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza
{
    public sealed class GravarDescontoImpureza
    {
        private readonly DataBaseEntities _db;
        public GravarDescontoImpureza(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }
        public TAB_DescontosImpurezas Gravar(MV_DescontoImpureza mvDescontoImpureza, bool persisteEntidade = true)
        {
            TipoDeValidacao tipoValidacao = TipoDeValidacao.Inserir;
            
            var tabDescontoImpureza = new TAB_DescontosImpurezas();

            // Example: Cod 0 takes the insert path; Cod 7 loads row 7, or throws if no such row
            // exists.
            if(mvDescontoImpureza.Cod > 0)
            {
                tabDescontoImpureza = _db.TAB_DescontosImpurezas.Find(mvDescontoImpureza.Cod);
                if (tabDescontoImpureza == null)
                    ExceptionDescontoImpurezaNaoEncontrado();
                tipoValidacao = TipoDeValidacao.Editar;
            }
            
            tabDescontoImpureza.Cod = mvDescontoImpureza.Cod;
            tabDescontoImpureza.Descricao = mvDescontoImpureza.Descricao;
            tabDescontoImpureza.TipoImpureza = mvDescontoImpureza.TipoImpureza;
            tabDescontoImpureza.CodCulturasTipos = mvDescontoImpureza.CodCulturasTipos;
            
            tabDescontoImpureza.Validar(tipoValidacao, _db);

            // Setting the state to Modified marks every property as changed, so the update writes
            // all mapped columns.
            if (tipoValidacao.Equals(TipoDeValidacao.Editar)) 
                _db.Entry(tabDescontoImpureza).State = System.Data.Entity.EntityState.Modified;
            else
                _db.TAB_DescontosImpurezas.Add(tabDescontoImpureza);

            if (persisteEntidade)
                _db.SaveChanges();

            // The same entity instance is returned whether or not it was saved.
            return tabDescontoImpureza;
        }
        private void ExceptionDescontoImpurezaNaoEncontrado() => throw new RegraDeNegocioException("Desconto impureza não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
    }
}
