/*
 * Deletes stored collection-return records whose IDGuid is in the given list. Each record is
 * validated for deletion, the set is removed from the shared context, and audit entries are
 * written before an optional save. Records with Layout Mvt201 are audited as one summary per bank;
 * the rest get one summary per bank, IDGuid and file name.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.Boleto;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Retornos.Titulos
{
    public class ExcluirTitulos
    {
        private DataBaseEntities _db;

        public ExcluirTitulos(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Excluir(List<string> idGuids, bool persisteEntidade = true)
        {
            //Validar exclusão
            var lstTitulos = _db.TAB_FinanceiroTitulosCobrancasRetornos.Where(r => idGuids.Contains(r.IDGuid.ToString())).ToList();
            // Validation runs before RemoveRange, so an exception thrown here stops the method
            // before anything is removed or audited.
            lstTitulos.ForEach(x => x.Validar(TipoDeValidacao.Exclusao, _db));

            _db.TAB_FinanceiroTitulosCobrancasRetornos.RemoveRange(lstTitulos);

            if (lstTitulos.Count > 0) {
                var lstSemAcessoOutroPortal = lstTitulos.Where(x => x.Layout != Layout.Mvt201).ToList();
                var lstComAcessoOutroPortal = lstTitulos.Except(lstSemAcessoOutroPortal).ToList();

                var lstResumoBancos = lstComAcessoOutroPortal.GroupBy(pag => new { pag.CodBancos }).Select(g => new { g.Key.CodBancos, QuantidadeRegistros = g.Count() }).ToList();
                // Example: four records from one file of bank 3 give one entry with Registros: 4.
                // The entry shows the file name, or the IDGuid when the name is null.
                var lstResumoArquivos = lstSemAcessoOutroPortal.GroupBy(pag => new { pag.CodBancos, pag.IDGuid, pag.NomeArquivo }).Select(g => new { g.Key.CodBancos, g.Key.IDGuid, g.Key.NomeArquivo, QuantidadeRegistros = g.Count() }).ToList();

                foreach (var resumo in lstResumoBancos)
                    new Auditoria(_db).Gravar(Auditoria.Acao.Excluiu, string.Format("Excluiu registros de retorno de cobrança de bancos [{0}] - Registros: {1}", resumo.CodBancos, resumo.QuantidadeRegistros), "Arquivo", resumo.CodBancos.ToString());

                foreach (var resumoArquivo in lstResumoArquivos)
                    new Auditoria(_db).Gravar(Auditoria.Acao.Excluiu, string.Format("Excluiu arquivo de retorno de cobrança [{0}] de bancos [{1}] - Registros: {2}", resumoArquivo.NomeArquivo ?? resumoArquivo.IDGuid.ToString(), resumoArquivo.CodBancos, resumoArquivo.QuantidadeRegistros), "Arquivo", resumoArquivo.CodBancos.ToString());
            }

            // With false, the removals stay pending in _db until the caller saves it.
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
