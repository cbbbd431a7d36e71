/*
 * Deletes one Pis/Cofins rule together with its linked natureza de operação, NCM, empresa and
 * produto categoria fiscal rows. It loads the rule by key, runs exclusion validation, then
 * collects the Cod values of each linked table and hands them to that table's deleter with
 * persistence off. All removals therefore stay pending on the one shared context. The rule itself
 * is removed last, and SaveChanges runs only when the caller asks for it.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.Empresas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.NaturezaOperacao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.NCM;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.ProdutosCategoriaFiscal;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins
{
    public class ExcluirRegrasPisCofins
    {
        private DataBaseEntities _db;

        public ExcluirRegrasPisCofins(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// With persisteEntidade false nothing is written, and the caller must call SaveChanges on
        /// the same context, for example after removing several rules.
        /// </summary>
        public void Excluir(int codRegrasPisCofins, bool persisteEntidade)
        {
            var entidade = _db.TAB_RegrasPisCofins.Find(codRegrasPisCofins);

            if (entidade == null)
                throw new RegraDeNegocioException("Não foi possível remover, regra de Pis/Cofins não encontrada.");

            // Runs before any linked row is queued for removal.
            entidade.Validar(Util.TipoDeValidacao.Exclusao, _db);

            //natureza de operação
            var codsNaturezasOperacao = _db.TAB_RegrasPisCofinsNaturezaOperacao.Where(regNat => regNat.CodRegrasPisCofins == codRegrasPisCofins).Select(regNat => regNat.Cod).ToList();

            // An empty list skips creating the deleter. For example, a rule with no natureza rows
            // goes straight to the NCM step.
            if (codsNaturezasOperacao.Count() > 0)
                new ExcluirRegrasPisCofinsNaturezaOperacao(_db).Excluir(codsNaturezasOperacao, false);

            //NCM
            var codsNCM = _db.TAB_RegrasPisCofinsNCM.Where(regNCM => regNCM.CodRegrasPisCofins == codRegrasPisCofins).Select(regNCM => regNCM.Cod).ToList();

            if (codsNCM.Count() > 0)
                new ExcluirRegrasPisCofinsNCM(_db).Excluir(codsNCM, false);

            //empresas
            var codsEmpresa = _db.TAB_RegrasPisCofinsEmpresas.Where(regEmp => regEmp.CodRegrasPisCofins == codRegrasPisCofins).Select(regEmp => regEmp.Cod).ToList();

            if (codsEmpresa.Count() > 0)
                new ExcluirRegrasPisCofinsEmpresas(_db).Excluir(codsEmpresa, false);

            //Produto Categoria Fiscal
            var codsProdutoCategoriaFiscal = _db.TAB_RegrasPisCofinsProdutosCategoriaFiscal.Where(regPcf => regPcf.CodRegrasPisCofins == codRegrasPisCofins).Select(regPcf => regPcf.Cod).ToList();

            if (codsProdutoCategoriaFiscal.Count() > 0)
                new ExcluirRegrasPisCofinsProdutosCategoriaFiscal(_db).Excluir(codsProdutoCategoriaFiscal, false);

            // The parent is removed only after every linked row has been queued, and all of them
            // share this context.
            _db.TAB_RegrasPisCofins.Remove(entidade);
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
