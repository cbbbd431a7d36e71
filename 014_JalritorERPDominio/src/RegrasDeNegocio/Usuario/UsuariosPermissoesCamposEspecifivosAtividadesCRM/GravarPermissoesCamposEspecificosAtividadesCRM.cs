/*
 * Saves CRM activity field permissions given as a list of PermissoesCamposEspecificos. Entries
 * with a positive CodCamposEspecificos each become one row of the specific-fields table, updated
 * when their Cod is set and inserted otherwise. Entries with CodCamposEspecificos zero are folded
 * into one row of the fields table, where each entry fills the byte column that matches its
 * database field name. Each entity is validated before it is attached to the context, and nothing
 * is written until the single SaveChanges at the end.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.UsuariosPermissoesCamposEspecifivosAtividadesCRM.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.UsuariosPermissoesCamposEspecifivosAtividadesCRM
{
    public class GravarPermissoesCamposEspecificosAtividadesCRM
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A null context creates a new one; a shared context lets this save join other pending
        /// changes, since the SaveChanges below commits everything tracked.
        /// </summary>
        public GravarPermissoesCamposEspecificosAtividadesCRM(DataBaseEntities db = null)
        {
            if (db == null) _db = new DataBaseEntities();
            else _db = db;
        }

        public void Gravar(List<PermissoesCamposEspecificos> permissoesCamposEspecificos)
        {
            try
            {
                var tipoValidacao = TipoDeValidacao.Inserir;

                // Entries with a positive CodCamposEspecificos each map to their own
                // specific-field row; a negative value falls in neither this group nor the zero
                // group below.
                var permissoesCamposEspecificosRetorno = permissoesCamposEspecificos.Where(x => x.CodCamposEspecificos > 0).ToList();

                foreach (var campoEspecifico in permissoesCamposEspecificosRetorno)
                {
                    var alterar = false;
                    // Reset per entry so one entry's mode never carries over to the next.
                    tipoValidacao = TipoDeValidacao.Inserir;
                    // Cod null or 0 means a new row. Any other value updates the stored row with that key.
                    if (campoEspecifico.Cod == null || campoEspecifico.Cod == 0)
                    {
                        alterar = false;
                        tipoValidacao = TipoDeValidacao.Inserir;
                    }
                    else
                    {
                        alterar = true;
                        tipoValidacao = TipoDeValidacao.Alterar;
                    }
                    TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos usuariosPermissoesCamposEspecifico;
                    if (alterar)
                    {
                        // Find looks the key up in the context before the database; a missing row
                        // stops the whole save with a business-rule error before SaveChanges runs.
                        usuariosPermissoesCamposEspecifico = _db.TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos.Find(campoEspecifico.Cod) ?? throw new RegraDeNegocioException("Cadastro não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                    }
                    else
                        usuariosPermissoesCamposEspecifico = new TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos();


                    // The key columns come from each entry, so different entries may target
                    // different users or groups.
                    usuariosPermissoesCamposEspecifico.CodUsuarios = campoEspecifico.CodUsuarios;
                    usuariosPermissoesCamposEspecifico.CodUsuariosGrupos = campoEspecifico.CodUsuariosGrupos;
                    usuariosPermissoesCamposEspecifico.CodAtividadesGrupos = campoEspecifico.CodAtividadesGrupos;
                    usuariosPermissoesCamposEspecifico.CodCamposEspecificos = campoEspecifico.CodCamposEspecificos;
                    // Valor, an OpcoesCampoValor that reads as Branco when unset, is stored
                    // through ConversorHelper.Byte.
                    usuariosPermissoesCamposEspecifico.Valor = ConversorHelper.Byte(campoEspecifico.Valor);

                    // The entry's display label is passed to validation along with the
                    // insert-or-update mode chosen above.
                    usuariosPermissoesCamposEspecifico.Validar(tipoValidacao, _db, campoEspecifico.Descricao);

                    // A found entity is marked Modified so all its columns are written, while a
                    // new one is added to the set.
                    if (alterar)
                        _db.Entry(usuariosPermissoesCamposEspecifico).State = System.Data.Entity.EntityState.Modified;
                    else
                        _db.TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos.Add(usuariosPermissoesCamposEspecifico);
                }

                // The remaining entries, those with CodCamposEspecificos zero, describe one fields
                // row; reassigning the parameter leaves the caller's list untouched.
                permissoesCamposEspecificos = permissoesCamposEspecificos.Where(x => x.CodCamposEspecificos == 0).ToList();
                // The first entry's Cod decides insert or update for the whole row, and with no
                // such entries it is null. For example, entries with Cod 7 update row 7, while an
                // empty group still inserts a new row with CodUsuarios and CodUsuariosGrupos null
                // and CodAtividadesGrupos 0.
                int? Cod = permissoesCamposEspecificos.Select(x => x.Cod).FirstOrDefault();

                var alterarUsuariosPermissoesCRMAtividadesTiposCampos = false;
                tipoValidacao = TipoDeValidacao.Inserir;
                if (Cod != null && Cod != 0)
                {
                    alterarUsuariosPermissoesCRMAtividadesTiposCampos = true;
                    tipoValidacao = TipoDeValidacao.Alterar;
                }
                else
                {
                    alterarUsuariosPermissoesCRMAtividadesTiposCampos = false;
                    tipoValidacao = TipoDeValidacao.Inserir;
                }

                TAB_UsuariosPermissoesCRMAtividadesTiposCampos usuariosPermissoesCRMAtividadesTiposCampos;
                if (alterarUsuariosPermissoesCRMAtividadesTiposCampos)
                {
                    usuariosPermissoesCRMAtividadesTiposCampos = _db.TAB_UsuariosPermissoesCRMAtividadesTiposCampos.Find(Cod) ?? throw new RegraDeNegocioException("Cadastro não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                }
                else
                    usuariosPermissoesCRMAtividadesTiposCampos = new TAB_UsuariosPermissoesCRMAtividadesTiposCampos();

                // The keys are also taken from the first entry only, so keys on later entries are
                // ignored.
                var CodUsuarios = permissoesCamposEspecificos.Select(x => x.CodUsuarios).FirstOrDefault();
                var CodUsuariosGrupos = permissoesCamposEspecificos.Select(x => x.CodUsuariosGrupos).FirstOrDefault();
                var CodAtividadesGrupos = permissoesCamposEspecificos.Select(x => x.CodAtividadesGrupos).FirstOrDefault();

                usuariosPermissoesCRMAtividadesTiposCampos.CodUsuarios = CodUsuarios;
                usuariosPermissoesCRMAtividadesTiposCampos.CodUsuariosGrupos = CodUsuariosGrupos;
                usuariosPermissoesCRMAtividadesTiposCampos.CodAtividadesGrupos = CodAtividadesGrupos;

                // Each entry sets the byte column named by its DescricaoCampoBanco, so Sprint
                // writes the Sprint column. Names not listed change no column, and a repeated name
                // keeps the last entry's value.
                foreach (var item in permissoesCamposEspecificos)
                {
                    switch (item.DescricaoCampoBanco)
                    {
                        case "Acompanhamento":
                            usuariosPermissoesCRMAtividadesTiposCampos.Acompanhamento = ConversorHelper.Byte(item.Valor);
                            break;
                        case "Analise":
                            usuariosPermissoesCRMAtividadesTiposCampos.Analise = ConversorHelper.Byte(item.Valor);
                            break;
                        case "Participantes":
                            usuariosPermissoesCRMAtividadesTiposCampos.Participantes = ConversorHelper.Byte(item.Valor);
                            break;
                        case "Arquivos":
                            usuariosPermissoesCRMAtividadesTiposCampos.Arquivos = ConversorHelper.Byte(item.Valor);
                            break;
                        case "Contrato":
                            usuariosPermissoesCRMAtividadesTiposCampos.Contrato = ConversorHelper.Byte(item.Valor);
                            break;
                        case "Dados_de_Acesso":
                            usuariosPermissoesCRMAtividadesTiposCampos.Dados_de_Acesso = ConversorHelper.Byte(item.Valor);
                            break;
                        case "DataPrevisao":
                            usuariosPermissoesCRMAtividadesTiposCampos.DataPrevisao = ConversorHelper.Byte(item.Valor);
                            break;
                        case "Descricao":
                            usuariosPermissoesCRMAtividadesTiposCampos.Descricao = ConversorHelper.Byte(item.Valor);
                            break;
                        case "DescricaoInterna":
                            usuariosPermissoesCRMAtividadesTiposCampos.DescricaoInterna = ConversorHelper.Byte(item.Valor);
                            break;
                        case "Documentos":
                            usuariosPermissoesCRMAtividadesTiposCampos.Documentos = ConversorHelper.Byte(item.Valor);
                            break;
                        case "Itens_Produtos":
                            usuariosPermissoesCRMAtividadesTiposCampos.Itens_Produtos = ConversorHelper.Byte(item.Valor);
                            break;
                        case "Prioridade":
                            usuariosPermissoesCRMAtividadesTiposCampos.Prioridade = ConversorHelper.Byte(item.Valor);
                            break;
                        case "Produtos":
                            usuariosPermissoesCRMAtividadesTiposCampos.Produtos = ConversorHelper.Byte(item.Valor);
                            break;
                        case "ProdutosFilhosCRM":
                            usuariosPermissoesCRMAtividadesTiposCampos.ProdutosFilhosCRM = ConversorHelper.Byte(item.Valor);
                            break;
                        case "Projeto":
                            usuariosPermissoesCRMAtividadesTiposCampos.Projeto = ConversorHelper.Byte(item.Valor);
                            break;
                        case "Qualificacao":
                            usuariosPermissoesCRMAtividadesTiposCampos.Qualificacao = ConversorHelper.Byte(item.Valor);
                            break;
                        case "Responsavel":
                            usuariosPermissoesCRMAtividadesTiposCampos.Responsavel = ConversorHelper.Byte(item.Valor);
                            break;
                        case "Solicitante":
                            usuariosPermissoesCRMAtividadesTiposCampos.Solicitante = ConversorHelper.Byte(item.Valor);
                            break;
                        case "Sprint":
                            usuariosPermissoesCRMAtividadesTiposCampos.Sprint = ConversorHelper.Byte(item.Valor);
                            break;
                        case "TempoEstimado":
                            usuariosPermissoesCRMAtividadesTiposCampos.TempoEstimado = ConversorHelper.Byte(item.Valor);
                            break;
                        case "Titulo":
                            usuariosPermissoesCRMAtividadesTiposCampos.Titulo = ConversorHelper.Byte(item.Valor);
                            break;
                        case "Matriz":
                            usuariosPermissoesCRMAtividadesTiposCampos.Matriz = ConversorHelper.Byte(item.Valor);
                            break;
                    }
                }
                // Validation runs once, after all columns are filled, with the mode picked from
                // Cod.
                usuariosPermissoesCRMAtividadesTiposCampos.Validar(tipoValidacao, _db);
                if (alterarUsuariosPermissoesCRMAtividadesTiposCampos)
                    _db.Entry(usuariosPermissoesCRMAtividadesTiposCampos).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_UsuariosPermissoesCRMAtividadesTiposCampos.Add(usuariosPermissoesCRMAtividadesTiposCampos);

                // A single SaveChanges commits the specific-field rows and the fields row
                // together, along with anything else pending on the context.
                _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule errors are rethrown wrapped, keeping the original message and the
                // inner exception; other exceptions pass through uncaught.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
