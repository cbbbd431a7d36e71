/*
 * Deletes custom filter/parameter rows, either one by key or every row tied to a report-generator
 * version or dashboard indicator. Both paths end in the entity overload, which validates each row
 * for deletion and removes it from the shared context. Child calls pass false for saving, so a
 * single SaveChanges at the outer level commits all removals together.
 */
using System;
using System.Collections.Generic;
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioRelatorios;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros
{
    public class ExcluirFiltrosParametros
   {
       private DataBaseEntities _db;

       /// <summary>
       /// Reusing a caller's context lets these deletions join the caller's pending changes;
       /// without one, the class works on its own fresh context.
       /// </summary>
       public ExcluirFiltrosParametros(DataBaseEntities db = null)
       {
           if (db != null)
               _db = db;
           else
               _db = new DataBaseEntities();
       }

       public void Excluir(int codFiltrosParametros, bool persisteEntidade = true)
       {
           // Find yields null for an unknown key, and that null still reaches the overload below,
           // which turns it into a business-rule exception.
           var tabGeradorRelatoriosFiltrosParametros = _db.TAB_FiltrosParametrosPersonalizados.Find(codFiltrosParametros);

           if (tabGeradorRelatoriosFiltrosParametros != null)
           {
               // Dependent report-dispatch filter records are removed first, with saving off, so
               // they commit in the same SaveChanges as this row.
               var erpEnvioRelatoriosFiltrosParametros = new RotinasAutomaticas.EnvioRelatorios.EnvioRelatoriosFiltrosParametros.ExcluirEnvioRelatoriosFiltrosParametros(_db);
               erpEnvioRelatoriosFiltrosParametros.ExcluirFiltrosParametrosGeradorRelatorios(tabGeradorRelatoriosFiltrosParametros.Cod, false);
           }

           Excluir(tabGeradorRelatoriosFiltrosParametros, persisteEntidade);
       }

      public void Excluir(TAB_FiltrosParametrosPersonalizados tabGeradorRelatoriosFiltrosParametros, bool persisteEntidade)
      {
         if (tabGeradorRelatoriosFiltrosParametros == null)
            throw new RegraDeNegocioException("Filtro/parâmetro do gerador de relatórios não encontrado para ser excluído.");

         // Delete-type validation runs against this same context before the row is marked for
         // removal.
         tabGeradorRelatoriosFiltrosParametros.Validar(TipoDeValidacao.Delete, _db);

         _db.TAB_FiltrosParametrosPersonalizados.Remove(tabGeradorRelatoriosFiltrosParametros);

         if (persisteEntidade)
            _db.SaveChanges();
     }

       public void ExcluirTodos(int codOrigem, OrigemFiltrosParametros origem, bool persisteEntidade)
       {
           var lista = _db.TAB_FiltrosParametrosPersonalizados.Select(ger => ger);

           // Starts from an always-true predicate so each branch only has to AND its own condition
           // onto it.
           var predicate = PredicateBuilder.True<TAB_FiltrosParametrosPersonalizados>();

           // Any origin other than the report generator falls into the dashboard-indicator branch.
           if (origem.Equals(OrigemFiltrosParametros.GeradorRelatorios))
           {
               // A code of zero or less selects unlinked rows that belong to the session user
               // instead of a specific version.
               if(codOrigem>0)
                    predicate = predicate.And(x => x.CodGeradorRelatoriosVersoes == codOrigem);
               else
                    predicate = predicate.And(x => x.CodGeradorRelatoriosVersoes == null && x.CodUsuarios == _db.SessionUser.Cod);
           }
           else
           {
               if (codOrigem > 0)
                   predicate = predicate.And(x => x.CodIndicadoresNewDashboards == codOrigem);
               else
                   predicate = predicate.And(x => x.CodIndicadoresNewDashboards == null && x.CodUsuarios == _db.SessionUser.Cod);
           }

          
           // AsExpandable lets LinqKit expand the built predicate for the query provider, and
           // ToList materializes the rows before any of them are removed.
           var tabGeradoresRelatorioFiltroParametroBuscada = lista.AsExpandable().Where(predicate).ToList();
           // Each row is removed without saving so the single save below commits the whole batch.
           tabGeradoresRelatorioFiltroParametroBuscada.ForEach(x => Excluir(x, false));

           if (persisteEntidade)
               _db.SaveChanges();
       }
   }
}
