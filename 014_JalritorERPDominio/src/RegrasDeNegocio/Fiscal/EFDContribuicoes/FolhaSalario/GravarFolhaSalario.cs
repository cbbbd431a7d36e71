/*
 * Inserts or updates a payroll record in TAB_EFDContribuicoesM350 from MV_FolhaSalario. When Edit
 * is set, it loads the row by Cod and validates as Editando; otherwise it builds a new entity and
 * validates as Incluindo. Both paths copy the same totals and PIS rate before validation. The
 * entity is then marked modified or added, and SaveChanges runs only when persisteEntidade is
 * true, so a shared context can hold several pending writes.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.FolhaSalario.Entidades;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.FolhaSalario
{
    public class GravarFolhaSalario
    {
        private DataBaseEntities _db;

        public GravarFolhaSalario(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_EFDContribuicoesM350 Gravar(MV_FolhaSalario folha, bool persisteEntidade)
        {
            try
            {
                var folhaSalario = new TAB_EFDContribuicoesM350();
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Incluindo;

                if (folha.Edit)
                {
                    folhaSalario = _db.TAB_EFDContribuicoesM350.Find(folha.Cod);

                    // An edit whose Cod is not found is refused; it never turns into an insert.
                    if (folhaSalario == null)
                        throw new RegraDeNegocioException("Registro referente a Folha de Salário não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    tipoDeValidacao = TipoDeValidacao.Editando;
                }

                folhaSalario.CodEmpresasMatriz = folha.CodEmpresasMatriz;
                // AnoMes is read through the partial class getter, so a month-first AnoMesTela
                // such as "122023" is stored as 202312.
                folhaSalario.AnoMes = folha.AnoMes;
                folhaSalario.ValorTotalBaseCalculo = folha.ValorTotalBaseCalculo;
                folhaSalario.ValorTotalContribuicaoFolhaSalario = folha.ValorTotalContribuicaoFolhaSalario;
                folhaSalario.ValorTotalExclusaoBaseCalculo = folha.ValorTotalExclusaoBaseCalculo;
                folhaSalario.ValorTotalFolhaSalario = folha.ValorTotalFolhaSalario;
                folhaSalario.AliquotaPIS = folha.AliquotaPIS;

                folhaSalario.Validar(tipoDeValidacao, _db);

                if (folha.Edit)
                    _db.Entry(folhaSalario).State = EntityState.Modified;
                else
                    _db.TAB_EFDContribuicoesM350.Add(folhaSalario);

                if (persisteEntidade)
                    _db.SaveChanges();

                return folhaSalario;
            }
            catch (RegraDeNegocioException ex)
            {
                // Only RegraDeNegocioException is rewrapped, keeping its message; other errors
                // propagate as thrown.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
