/*
 * Inserts or updates withheld-at-source rows from MV_ValoresRetidosFonte models, and adds new
 * deductions to an existing row's balance. Gravar chooses insert or update from the model's Edit
 * flag, copies every field, validates in the matching mode and registers the entity with the
 * context. The list overload saves all items together, and AtualizarSaldo recomputes the balance
 * from the stored total. Each method saves only when asked, so a caller sharing the context can
 * commit several operations at once.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;
using U = Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ValoresRetidosFonte
{
    public class GravarValoresRetidosFonte
    {
        DataBaseEntities _db;

        public GravarValoresRetidosFonte(DataBaseEntities db = null)
        {
            if (db is null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_EFDContribuicoesSaldosValoresRetidosFonte Gravar(Entidades.MV_ValoresRetidosFonte valoresRetido, bool persisteEntidade)
        {
            try
            {
                var registro = new TAB_EFDContribuicoesSaldosValoresRetidosFonte();
                U.TipoDeValidacao tipoDeValidacao;
                tipoDeValidacao = U.TipoDeValidacao.Inserir;

                // Edit mode replaces the fresh instance with the tracked row found by Cod and
                // switches validation to Editar. Otherwise the new instance is filled and
                // validated as an insert.
                if (valoresRetido.Edit)
                {
                    registro = _db.TAB_EFDContribuicoesSaldosValoresRetidosFonte.Find(valoresRetido.Cod);

                    if (registro is null)
                        throw new RegraDeNegocioException("Registro referente a Valores Retido na Fonte não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    tipoDeValidacao = U.TipoDeValidacao.Editar;
                }

                registro.Tipo = valoresRetido.Tipo;
                registro.CodEmpresasMatriz = valoresRetido.CodEmpresasMatriz;
                // AnoMes and ValorSaldoRetencao are read through the model's derived getters. The
                // stored period therefore comes from AnoMesTela when that text has six characters,
                // and the stored balance is total minus deducted unless a positive balance was
                // set.
                registro.AnoMes = valoresRetido.AnoMes;
                registro.IndicadorNaturezaRetencao = valoresRetido.IndicadorNaturezaRetencao;
                registro.ValorTotalRetencao = valoresRetido.ValorTotalRetencao;
                registro.ValorRetencaoDeduzida = valoresRetido.ValorRetencaoDeduzida;
                registro.ValorRetencaoPedidoRestituicao = valoresRetido.ValorRetencaoPedidoRestituicao;
                registro.ValorRetencaoDeclaracaoCompensacao = valoresRetido.ValorRetencaoDeclaracaoCompensacao;
                registro.ValorSaldoRetencao = valoresRetido.ValorSaldoRetencao;

                registro.Validar(tipoDeValidacao, _db);

                // The edited row is marked Modified explicitly and the new one is Added. These
                // explicit states matter in the batch overload, where automatic change detection
                // is switched off and property edits alone would not be noticed.
                if (valoresRetido.Edit)
                    _db.Entry(registro).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_EFDContribuicoesSaldosValoresRetidosFonte.Add(registro);

                if (persisteEntidade)
                    _db.SaveChanges();

                return registro;
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }

        public void Gravar(List<Entidades.MV_ValoresRetidosFonte> valoresRetido)
        {
            try
            {
                // Change detection is off while the items are registered and is turned back on in
                // finally, even when an item throws. Items are written only by the single
                // SaveChanges after the loop, so an exception during the loop means this method
                // saves nothing.
                _db.Configuration.AutoDetectChangesEnabled = false;

                foreach (var item in valoresRetido)
                {
                    Gravar(item, false);
                }

                _db.SaveChanges();
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
            finally
            {
                _db.Configuration.AutoDetectChangesEnabled = true;
            }
        }

        public TAB_EFDContribuicoesSaldosValoresRetidosFonte AtualizarSaldo(int cod, decimal valorDeduzido, bool persisteEntidade)
        {
            try
            {
                var registro = new TAB_EFDContribuicoesSaldosValoresRetidosFonte();
                U.TipoDeValidacao tipoDeValidacao;
                tipoDeValidacao = U.TipoDeValidacao.Editar;

                registro = _db.TAB_EFDContribuicoesSaldosValoresRetidosFonte.Find(cod);

                if (registro is null)
                    throw new RegraDeNegocioException("Registro referente a Valores Retido na Fonte não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                // A null ValorRetencaoDeduzida counts as zero before the new deduction is added,
                // and the balance is then recomputed from the total. For example, total 100,
                // stored deduction 20 and valorDeduzido 30 give deduction 50 and balance 50. A
                // null total makes the balance null.
                registro.ValorRetencaoDeduzida = (registro.ValorRetencaoDeduzida ?? 0) + valorDeduzido;

                registro.ValorSaldoRetencao = registro.ValorTotalRetencao - registro.ValorRetencaoDeduzida;

                registro.Validar(tipoDeValidacao, _db);

                _db.Entry(registro).State = System.Data.Entity.EntityState.Modified;

                if (persisteEntidade)
                    _db.SaveChanges();

                return registro;
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
