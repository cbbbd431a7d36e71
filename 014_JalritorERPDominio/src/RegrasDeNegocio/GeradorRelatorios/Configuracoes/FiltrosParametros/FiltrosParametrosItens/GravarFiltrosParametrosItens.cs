/*
 * Creates option items for report filter parameters and keeps an in-memory list of them bound to a
 * grid. Gravar copies a view model into a new entity, runs the entity's insert validation against
 * the shared context, adds it, and saves only when asked, so callers can batch several items into
 * one SaveChanges. AdicionaItemGrid checks a new item only against the items already in the list,
 * appends it and rebinds the grid, without touching the database.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.FiltrosParametros.FiltrosParametrosItens.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Controls;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.FiltrosParametros.FiltrosParametrosItens
{
    public class GravarFiltrosParametrosItens
    {
        private DataBaseEntities _db;
        public GravarFiltrosParametrosItens(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_GeradorRelatoriosFiltrosParametrosItens Gravar(MV_FiltrosParametrosItens mvFiltrosParametrosItens, Boolean persisteEntidade)
        {
            var entity = new TAB_GeradorRelatoriosFiltrosParametrosItens();
            // Gravar only inserts; Cod is not copied, so the new entity keeps its default and the
            // duplicate query excludes no saved row.
            var validacao = TipoDeValidacao.Incluir;

            entity.CodGeradorRelatoriosFiltrosParametros = mvFiltrosParametrosItens.CodGeradorRelatoriosFiltrosParametros;
            entity.Valor = mvFiltrosParametrosItens.Valor;
            entity.Descricao = mvFiltrosParametrosItens.Descricao;

            // Validation runs before Add, and its duplicate query reads saved rows, so items added
            // earlier with persisteEntidade false are not compared with each other.
            entity.Validar(validacao, _db);

            _db.TAB_GeradorRelatoriosFiltrosParametrosItens.Add(entity);
            // With false the entity is only tracked; the caller must call SaveChanges on this same
            // context.
            if (persisteEntidade)
                _db.SaveChanges();

            return entity;
        }

        public void AdicionaItemGrid(GridView gridView, List<MV_FiltrosParametrosItens> itensGrid, MV_FiltrosParametrosItens novoItem)
        {
            // Only null or empty is rejected here; a whitespace-only description passes this check
            // but fails the entity's own validation later.
            if (String.IsNullOrEmpty(novoItem.Descricao))
                throw new RegraDeNegocioException("Descrição não informada.", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametrosItens>(x => x.Descricao)));

            // Rejects a same Valor or same Descricao (exact, case-sensitive), or a blank Valor
            // when the list already has one. Example: with {"1","Sim"} listed, {"2","Sim"} fails;
            // {null,"Não"} passes once, then {"","Talvez"} fails.
            if (itensGrid.Where(x => String.Equals(x.Valor, novoItem.Valor) || String.Equals(x.Descricao, novoItem.Descricao)).FirstOrDefault() != null || (itensGrid.Where(x => String.IsNullOrEmpty(x.Valor) || String.IsNullOrWhiteSpace(x.Valor)).Count() > 0 && (String.IsNullOrEmpty(novoItem.Valor) || String.IsNullOrWhiteSpace(novoItem.Valor))))
            {
                List<AttributeValidation> validacoes = new List<AttributeValidation>();
                validacoes.Add(new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametrosItens>(x => x.Valor)));
                validacoes.Add(new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametrosItens>(x => x.Descricao)));

                throw new RegraDeNegocioException("Item já cadastrado com este valor ou descrição.", validacoes);
            }

            // The caller's list is changed in place, and only after both checks pass.
            itensGrid.Add(novoItem);

            // Atualiza Grid
            Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes.GridViewHelper.MontaGridView<MV_FiltrosParametrosItens>(gridView, itensGrid);
            // The column at index 2 is shown only in edit mode.
            Jalritor.Util.UI.GridViewHelper.DefineVisibilidadeColuna(ref gridView, 2, VisibilidadeGridView.SomenteNaEdicao);
        }
    }
}
