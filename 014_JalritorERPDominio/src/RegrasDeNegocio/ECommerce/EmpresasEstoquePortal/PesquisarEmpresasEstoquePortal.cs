/*
 * Loads one company-portal link by key and returns it as a view model for editing. The projection
 * runs in the database and takes the first matching row. When no row matches, it raises a
 * business-rule exception with the key in the message instead of returning null. The context is
 * either passed in and shared, or created here.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.EmpresasEstoquePortal.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.EmpresasEstoquePortal
{
    public class PesquisarEmpresasEstoquePortal
    {
        private DataBaseEntities _db;
        /// <summary>
        /// Null creates a private context; passing one keeps the lookup in the caller's unit of
        /// work.
        /// </summary>
        public PesquisarEmpresasEstoquePortal(DataBaseEntities db = null)
        {
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }

        public MV_EcommerceEmpresasEstoquePortal Pesquisar(int codEmpresaEstoquePortal)
        {
            // DescricaoEmpresas stays null and Editar stays false. A caller sending this object
            // back to GravarEmpresasEstoquePortal must set Editar to true, or a new row is
            // inserted instead of this one being updated.
            MV_EcommerceEmpresasEstoquePortal empresasEstoquePortal = _db.TAB_ECommerceEmpresasEstoquePortal
                                                                        .Where(e => e.Cod == codEmpresaEstoquePortal)
                                                                        .Select(e => new MV_EcommerceEmpresasEstoquePortal
                                                                        {
                                                                            Cod = e.Cod,
                                                                            CodEmpresas = e.CodEmpresas,
                                                                            IntegrarEstoque = e.IntegrarEstoque,
                                                                            IntegrarPedidos = e.IntegrarPedidos,
                                                                            IntegrarFinanceiro = e.IntegrarFinanceiro,
                                                                            IntegrarSaldoGraos = e.IntegrarSaldoGraos,
                                                                            IntegrarInformeRendimentos = e.IntegrarInformeRendimentos
                                                                        }).FirstOrDefault();

            // For example, key 42 with no row gives the message "Empresa [42] não encontrada!".
            if (empresasEstoquePortal == null)
                throw new RegraDeNegocioException(String.Format("Empresa [{0}] não encontrada!", codEmpresaEstoquePortal));

            return empresasEstoquePortal;
        }
    }
}
