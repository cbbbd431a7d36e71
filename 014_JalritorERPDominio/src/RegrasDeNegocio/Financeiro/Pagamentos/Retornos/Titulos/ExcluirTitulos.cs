/*
 * Deletes stored bank-return payment rows selected by their IDGuid strings. Each row is validated
 * for deletion, one audit entry is written per imported file, and the changes are saved unless the
 * caller defers it.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Retornos.Titulos
{
    /// <summary>
    /// Classe para starts de exclusão de títulos
    /// </summary>
    public class ExcluirTitulos
    {
        /// <summary>
        /// Contexto
        /// </summary>
        private DataBaseEntities _db;
        
        /// <summary>
        /// Construtor padrão da classe
        /// </summary>
        /// <param name="db"></param>
        public ExcluirTitulos(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Exclui os retornos de pagamentos informados
        /// </summary>
        /// <param name="idGuids"></param>
        /// <param name="persisteEntidade"></param>
        public void Excluir(List<string> idGuids, bool persisteEntidade = true)
        {
            // The stored IDGuid is turned into a string to match the incoming list; an empty list
            // loads nothing.
            var titulosRetornos = _db.TAB_FinanceiroTitulosPagamentosRetornos.Where(r => idGuids.Contains(r.IDGuid.ToString())).ToList();

            // Each row is validated for deletion before any row is marked for removal.
            titulosRetornos.ForEach(x => x.Validar(TipoDeValidacao.Excluir, _db));
            _db.TAB_FinanceiroTitulosPagamentosRetornos.RemoveRange(titulosRetornos);

            if (titulosRetornos.Count > 0)
            {
                // Rows are grouped by bank, IDGuid and file name, so three deleted rows from one
                // file yield a single audit entry reading "Registros: 3".
                var arquivos = titulosRetornos.GroupBy(pag => new { pag.CodBancos, pag.IDGuid, pag.NomeArquivo }).Select(g => new { g.Key.CodBancos, g.Key.IDGuid, g.Key.NomeArquivo, QuantidadeRegistros = g.Count() }).ToList();

                foreach (var a in arquivos)
                {
                    new Auditoria(_db).Gravar(Auditoria.Acao.ExclusaoImportacaoRetornoPagamento, $"Excluiu arquivo de retorno de pagamento [{a.NomeArquivo ?? a.IDGuid.ToString()}] de bancos [{a.CodBancos}] - Registros: {a.QuantidadeRegistros}", "Arquivo", a.CodBancos.ToString()); 
                }
            }

            // Passing false leaves the removals and audit entries pending on the context for the
            // caller to save.
            if (persisteEntidade) _db.SaveChanges();
        }
    }
}
