/*
 * Deletes one origin per company record by key, running its delete validation first and saving at
 * once.
 */
#region .

using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Collections.Generic;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.OrigemEmpresa
{
    public class ExcluirOrigemEmpresa
    {
        private DataBaseEntities db;
        public ExcluirOrigemEmpresa(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public void Excluir(int Cod)
        {
            var origemOld = db.TAB_ProdutosOrigemEmpresa.Find(Cod);

            // An unknown key raises a business rule exception instead of being ignored.
            if (origemOld == null)
                throw new Util.UI.Mensagens.Exception.RegraDeNegocioException("Origem não encontrada.");

            // Validation comes before Remove and SaveChanges, so if it throws, nothing is deleted.
            origemOld.Validar(Util.TipoDeValidacao.AoExcluir, db);
            db.TAB_ProdutosOrigemEmpresa.Remove(origemOld);
            db.SaveChanges();
        }
    }
}
