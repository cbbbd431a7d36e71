/*
 * Imports an agrochemical product's prescriptions from the portal into the ERP database, with
 * every step working through one Entity Framework context. Importar first fetches the portal
 * product. It then brings in the cultures, application types, diagnoses and measure units the
 * prescriptions refer to, updates the product and its agrochemical record, and writes each
 * prescription with its diagnoses, matching local rows by portal integration codes. It calls
 * SaveChanges once at the end, and afterwards removes the emergency sheet file that a new one
 * replaced. Two fields carry the emergency-sheet state from AtualizaProdutoAgrotoxico to
 * Importar's success and failure paths.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.AppPortal.Agrotoxico;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicosPortal
{
    public class Receitas
    {
        /// <summary>
        /// Every step uses this context and hands it to the helper classes, so the single
        /// SaveChanges in Importar persists whatever the import changed in it.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Raised just before the portal's emergency sheet is written, so a business-rule failure
        /// from that point on makes Importar remove the file.
        /// </summary>
        private bool _fichaEmergenciaGravada;
        /// <summary>
        /// File name of the sheet the product had before this import, or null when it had none.
        /// </summary>
        private string _fichaEmergenciaAnterior;

        /// <summary>
        /// With no context given, the instance creates its own; passing one lets the import share a
        /// caller's context.
        /// </summary>
        public Receitas(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Importar(int codProduto, int codProdutoImportar, List<int> codReceitasImportar)
        {
            Util.AppPortal.Agrotoxico.Entidades.Produto produtoPortal = null;
            // Both fields are reset here so values left by an earlier call on this instance cannot
            // steer the cleanup of this one.
            _fichaEmergenciaGravada = false;
            _fichaEmergenciaAnterior = null;

            try
            {
                produtoPortal = BuscarReceitaPortal(codProduto, codProdutoImportar, codReceitasImportar);

                if (produtoPortal == null)
                    throw new RegraDeNegocioException("Receita não foi localizada, tente novamente.");

                // The four lookup imports run first because AtualizaReceita finds cultures,
                // application types, diagnoses and units by their portal codes and throws when any
                // one is missing.
                AtualizaCulturas(ref produtoPortal);

                AtualizaTipoAplicacao(ref produtoPortal);

                AtualizaDiagnosticos(ref produtoPortal);

                AtualizaUnidadesMedida(ref produtoPortal);

                AtualizaProduto(codProduto, ref produtoPortal);

                AtualizaProdutoAgrotoxico(codProduto, ref produtoPortal);

                AtualizaReceita(codProduto, ref produtoPortal);

                // Importar saves only here, after every step has run without throwing.
                _db.SaveChanges();

                // The sheet stored before is deleted only once the import is saved, and not when
                // the new sheet took its name.
                if (!String.IsNullOrEmpty(_fichaEmergenciaAnterior) && _fichaEmergenciaAnterior != _db.TAB_ProdutosAgrotoxicos.Find(codProduto).ArquivoFichaEmergencia)
                    new RegrasDeNegocio.Produto.Agrotoxicos.ExcluirProdutoAgrotoxico(_db).ExcluirArquivoFichaEmergencia(codProduto, _fichaEmergenciaAnterior);
            }
            catch (RegraDeNegocioException ex)
            {
                // Removes the portal's emergency sheet, by its file name, once this import has
                // started writing it, unless that is the stored sheet's name, which the product
                // keeps. The rethrow keeps the original message.
                if (_fichaEmergenciaGravada && produtoPortal.FichaEmergencia.NomeArquivo != _fichaEmergenciaAnterior)
                {
                    RegrasDeNegocio.Produto.Agrotoxicos.ExcluirProdutoAgrotoxico excluirProdutoAgrotoxico = new RegrasDeNegocio.Produto.Agrotoxicos.ExcluirProdutoAgrotoxico(_db);
                    excluirProdutoAgrotoxico.ExcluirArquivoFichaEmergencia(codProduto, produtoPortal.FichaEmergencia.NomeArquivo);
                }

                // Only RegraDeNegocioException is caught, so other exception types propagate as
                // they are and skip the file cleanup above.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// Any failure of the portal call is wrapped in RegraDeNegocioException with the same
        /// message, so Importar's catch sees it; no sheet has been written yet, so nothing is
        /// removed.
        /// </summary>
        private Util.AppPortal.Agrotoxico.Entidades.Produto BuscarReceitaPortal(int codProduto, int codProdutoImportar, List<int> codReceitasImportar)
        {
            try
            {
                return new Util.AppPortal.Agrotoxico.Receitas().Buscar(codProdutoImportar, codReceitasImportar);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        private void AtualizaCulturas(ref Util.AppPortal.Agrotoxico.Entidades.Produto produtoPortal)
        {
            // Keeps one culture per portal code, taking the first occurrence: prescriptions with
            // cultures 5, 5 and 8 give the list 5, 8.
            List<Util.AppPortal.Agrotoxico.Entidades.Cultura> culturas = produtoPortal.Receitas.Select(x => x.Cultura).GroupBy(x => x.Cod).Select(x => x.First()).ToList();

            new IntegracaoAgrotoxicosPortal.Culturas().Importar(_db, culturas, true);
        }

        private void AtualizaTipoAplicacao(ref Util.AppPortal.Agrotoxico.Entidades.Produto produtoPortal)
        {
            // Same de-duplication as for cultures, keyed on the application type's portal code.
            List<Util.AppPortal.Agrotoxico.Entidades.TipoAplicacao> tiposAplicacoes = produtoPortal.Receitas.Select(x => x.TipoAplicacao).GroupBy(x => x.Cod).Select(x => x.First()).ToList();

            new IntegracaoAgrotoxicosPortal.TiposAplicacoes().Importar(_db, tiposAplicacoes, true);
        }

        private void AtualizaDiagnosticos(ref Util.AppPortal.Agrotoxico.Entidades.Produto produtoPortal)
        {
            // Flattens the diagnoses of all prescriptions, then keeps one per portal code, so
            // diagnosis 12 listed in two prescriptions is imported once.
            List<Util.AppPortal.Agrotoxico.Entidades.Diagnostico> diagnosticos = produtoPortal.Receitas.SelectMany(r => r.Diagnosticos.Select(d => d.Diagnostico)).GroupBy(x => x.Cod).Select(x => x.First()).ToList();

            new IntegracaoAgrotoxicosPortal.Diagnosticos().Importar(_db, diagnosticos);
        }

        private void AtualizaUnidadesMedida(ref Util.AppPortal.Agrotoxico.Entidades.Produto produtoPortal)
        {
            // Both unit roles feed one list: dosage units 1, 2 and area units 2, 3 give 1, 2, 3
            // after the grouping by Cod, which removes duplicates that Union alone may keep when
            // they are distinct objects.
            List<Util.AppPortal.Agrotoxico.Entidades.UnidadeMedida> unidadesMedida = produtoPortal.Receitas.SelectMany(r => r.Diagnosticos.Select(u => u.UnidadeMedidaDosagem)).ToList().Union(produtoPortal.Receitas.SelectMany(r => r.Diagnosticos.Select(u => u.UnidadeMedidaAreaTratar)).ToList()).GroupBy(x => x.Cod).Select(x => x.First()).ToList();

            new IntegracaoAgrotoxicosPortal.UnidadesMedida().Importar(_db, unidadesMedida);
        }

        private void AtualizaProduto(int codProduto, ref Util.AppPortal.Agrotoxico.Entidades.Produto produtoPortal)
        {
            // The ERP product must already exist; the import only updates it.
            TAB_Produtos produto = _db.TAB_Produtos.Find(codProduto);

            if (produto == null)
                throw new RegraDeNegocioException("Produto para cadastrar a receita não foi localizado, tente novamente.");

            produto.Receituario = true;
            produto.IntegrarLivroReceitaSiga = true;
            produto.RegistroMinisterio = produtoPortal.Mapa;
            produto.PrincipioAtivo = produtoPortal.PrincipioAtivo;
            produto.TipoImpressaoTermoDefensivo = produtoPortal.TipoImpressaoTermoDefensivo;
            produto.DataUltimaAlteracao = DateTime.Now;

            // Flagging these properties as modified makes SaveChanges write them even when a new
            // value equals the one loaded.
            _db.Entry(produto).Property(x => x.Receituario).IsModified = true;
            _db.Entry(produto).Property(x => x.IntegrarLivroReceitaSiga).IsModified = true;
            _db.Entry(produto).Property(x => x.PrincipioAtivo).IsModified = true;
            _db.Entry(produto).Property(x => x.TipoImpressaoTermoDefensivo).IsModified = true;
            _db.Entry(produto).Property(x => x.DataUltimaAlteracao).IsModified = true;
        }

        private void AtualizaProdutoAgrotoxico(int codProduto, ref Util.AppPortal.Agrotoxico.Entidades.Produto produtoPortal)
        {
            Produto.Agrotoxicos.GravarProdutoAgrotoxico gravarProdutoAgrotoxico = new Produto.Agrotoxicos.GravarProdutoAgrotoxico(_db);

            // The agrochemical record is written from the portal's ONU and risk data, keyed on
            // codProduto; the entity returned is then used to clear the stored sheet.
            TAB_ProdutosAgrotoxicos produtoAgrotoxico = gravarProdutoAgrotoxico.Gravar(new Produto.Agrotoxicos.Entidades.ProdutoAgrotoxico
            {
                Cod = codProduto,
                NumeroONU = produtoPortal.NumeroONU,
                ClassificacaoToxicologica = produtoPortal.ClassificacaoToxicologica,
                ClasseRisco = produtoPortal.ClasseRisco,
                SubClasse = produtoPortal.SubClasse,
                GrupoEmbalagens = produtoPortal.GrupoEmbalagens,
                Complemento = produtoPortal.Complemento,
                DescricaoOnu = produtoPortal.DescricaoOnu,
                QuantidadeEmbalagensLimitada = produtoPortal.QuantidadeEmbalagensLimitada
            }, false);

            // Any sheet already stored has its fields cleared first, its file being deleted once
            // the import is saved. If the portal sends no sheet, the product ends up with none.
            if (!String.IsNullOrEmpty(produtoAgrotoxico.ArquivoFichaEmergencia))
            {
                _fichaEmergenciaAnterior = produtoAgrotoxico.ArquivoFichaEmergencia;

                produtoAgrotoxico.ArquivoFichaEmergencia = string.Empty;
                produtoAgrotoxico.DataArquivoFichaEmergencia = null;
                produtoAgrotoxico.CodUsuarios = null;
            }

            // A sheet counts only when the portal sends one with at least one byte of content.
            if (produtoPortal.FichaEmergencia != null && produtoPortal.FichaEmergencia.Arquivo.Length > 0)
            {
                // The flag is set before the write so that a failure inside GravarFichaEmergencia
                // still leads Importar to remove the file by its portal name.
                _fichaEmergenciaGravada = true;
                // The portal's file date is used when present, otherwise the current time.
                gravarProdutoAgrotoxico.GravarFichaEmergencia(codProduto, produtoPortal.FichaEmergencia.Arquivo, produtoPortal.FichaEmergencia.NomeArquivo, produtoPortal.FichaEmergencia.DataArquivo.HasValue ? produtoPortal.FichaEmergencia.DataArquivo.GetValueOrDefault() : DateTime.Now, false);
            }
        }

        private void AtualizaReceita(int codProduto, ref Util.AppPortal.Agrotoxico.Entidades.Produto produtoPortal)
        {
            Produto.Agrotoxicos.Receita.GravarReceita gravarReceita = new Produto.Agrotoxicos.Receita.GravarReceita(_db);
            Produto.Agrotoxicos.Receita.GravarReceitaDiagnosticos gravarReceitaDiagnosticos = new Produto.Agrotoxicos.Receita.GravarReceitaDiagnosticos(_db);

            // Each portal prescription either updates a matching local prescription of this
            // product or is written with Cod 0 when none matches.
            foreach (Util.AppPortal.Agrotoxico.Entidades.ProdutoReceita receitaPortal in produtoPortal.Receitas)
            {
                // Culture and application type are matched on their portal code columns; a missing
                // one aborts the whole import with a business-rule error.
                var cultura = _db.TAB_Culturas.Where(x => x.CodCulturasIntegracaoReceituarioPortal == receitaPortal.Cultura.Cod).FirstOrDefault();

                if (cultura == null)
                    throw new RegraDeNegocioException("Não foi possível localizar a cultura para cadastrar a receita, tente novamente ou entre em contato com o suporte.");

                var tipoAplicacao = _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicos.Where(x => x.CodTipoAplicacaoIntegracaoReceituarioPortal == receitaPortal.TipoAplicacao.Cod).FirstOrDefault();

                if (tipoAplicacao == null)
                    throw new RegraDeNegocioException("Não foi possível localizar o tipo de aplicação para cadastrar a receita, tente novamente ou entre em contato com o suporte.");

                // Matching tries the portal prescription code first, then falls back to the same
                // culture and application type. For example, a local prescription with culture 3
                // and type 7 but no portal code is picked for portal prescription 55 carrying
                // those codes.
                var receita = _db.agrotoxico_TAB_Receita.Where(x => x.CodProdutos == codProduto && x.CodReceitaIntegracaoReceituarioPortal == receitaPortal.Cod).FirstOrDefault();

                if (receita == null)
                    receita = _db.agrotoxico_TAB_Receita.Where(x => x.CodProdutos == codProduto && x.CodCulturas == cultura.Cod && x.CodTiposAplicacaoAgrotoxicos == tipoAplicacao.Cod).FirstOrDefault();

                // Cod is the matched prescription's code, or 0 when both lookups found nothing.
                receita = gravarReceita.Gravar(new Produto.Agrotoxicos.Receita.Entidades.Receita
                {
                    Cod = receita == null ? 0 : receita.Cod,
                    Ativo = receitaPortal.Ativo,
                    CodCulturas = cultura.Cod,
                    CodProdutos = codProduto,
                    CodTiposAplicacaoAgrotoxicos = tipoAplicacao.Cod,
                    ConversorDose = receitaPortal.ConversorDose,
                    Concentracao = receitaPortal.Concentracao,
                    Epoca = receitaPortal.Epoca,
                    Fitoxidade = receitaPortal.Fitoxidade,
                    Formulacao = receitaPortal.Formulacao,
                    IntervaloSeguranca = receitaPortal.IntervaloSeguranca,
                    ModalidadeAplicacao = receitaPortal.ModalidadeAplicacao,
                    Observacoes = receitaPortal.Observacoes,
                    Orientacao = receitaPortal.Orientacao,
                    Toxidade = receitaPortal.Toxidade
                }, false);

                // Stamping the portal code on the returned entity lets a later import of the same
                // prescription match it by the first lookup.
                receita.CodReceitaIntegracaoReceituarioPortal = receitaPortal.Cod;

                // Diagnoses follow the same pattern as prescriptions, within the prescription just
                // written.
                foreach (Util.AppPortal.Agrotoxico.Entidades.ProdutoReceitaDiagnostico diagnosticoPortal in receitaPortal.Diagnosticos)
                {
                    // Diagnosis, area unit and dosage unit are each resolved by portal code, and
                    // any one missing aborts the import.
                    var diagnostico = _db.agrotoxico_TAB_Diagnosticos.Where(x => x.CodDiagnosticoIntegracaoReceituarioPortal == diagnosticoPortal.Diagnostico.Cod).FirstOrDefault();

                    if (diagnostico == null)
                        throw new RegraDeNegocioException("Não foi possível localizar o diagnóstico para cadastrar a receita, tente novamente ou entre em contato com o suporte.");

                    var unidadeMedidaAreaTratar = _db.agrotoxico_TAB_UnidadesMedidas.Where(x => x.CodUnidadeMedidaIntegracaoReceituarioPortal == diagnosticoPortal.UnidadeMedidaAreaTratar.Cod).FirstOrDefault();

                    if (unidadeMedidaAreaTratar == null)
                        throw new RegraDeNegocioException("Não foi possível localizar a unidade de medida da área a tratar para cadastrar a receita, tente novamente ou entre em contato com o suporte.");

                    var unidadeMedidaDosagem = _db.agrotoxico_TAB_UnidadesMedidas.Where(x => x.CodUnidadeMedidaIntegracaoReceituarioPortal == diagnosticoPortal.UnidadeMedidaDosagem.Cod).FirstOrDefault();

                    if (unidadeMedidaDosagem == null)
                        throw new RegraDeNegocioException("Não foi possível localizar a unidade de medida da dosagem para cadastrar a receita, tente novamente ou entre em contato com o suporte.");

                    // The search runs over this prescription's own diagnosis collection: by portal
                    // code first, then by the same diagnosis, both units and an equal dosage, so a
                    // changed dosage does not match the fallback.
                    var receitaDiagnostico = receita.agrotoxico_TAB_ReceitaDiagnosticos.Where(x => x.CodReceitaDiagnosticoIntegracaoReceituarioPortal == diagnosticoPortal.Cod).FirstOrDefault();

                    if (receitaDiagnostico == null)
                        receitaDiagnostico = receita.agrotoxico_TAB_ReceitaDiagnosticos.Where(x => x.CodDiagnosticos == diagnostico.Cod && x.CodUnidadesMedidasAreaTratar == unidadeMedidaAreaTratar.Cod && x.CodUnidadesMedidasDosagem == unidadeMedidaDosagem.Cod && x.Dosagem == diagnosticoPortal.Dosagem).FirstOrDefault();

                    // The diagnosis is tied to the prescription through the navigation property,
                    // not a prescription code.
                    receitaDiagnostico = gravarReceitaDiagnosticos.Gravar(new Produto.Agrotoxicos.Receita.Entidades.ReceitaDiagnosticos
                    {
                        Cod = receitaDiagnostico == null ? 0 : receitaDiagnostico.Cod,
                        agrotoxico_TAB_Receita = receita,
                        Dosagem = diagnosticoPortal.Dosagem,
                        CodDiagnosticos = diagnostico.Cod,
                        CodUnidadesMedidasAreaTratar = unidadeMedidaAreaTratar.Cod,
                        CodUnidadesMedidasDosagem = unidadeMedidaDosagem.Cod
                    }, false);

                    // The portal code and season are set on the returned entity, so they are saved
                    // with it and the next import can match by code.
                    receitaDiagnostico.CodReceitaDiagnosticoIntegracaoReceituarioPortal = diagnosticoPortal.Cod;
                    receitaDiagnostico.Epoca = diagnosticoPortal.Epoca;
                }
            }
        }
    }
}
