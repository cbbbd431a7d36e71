/*
 * Brings the portal's diagnosis catalogue into the local agrotoxico diagnosis tables. The two
 * Buscar overloads forward single and paged lookups to the portal client. Importar first checks
 * that the WS_IMPORTACAO_BULAS plan module is active. Then, for each portal diagnosis, it finds a
 * local match by portal code or trimmed description, saves it through GravarDiagnosticos, stamps
 * the portal code, and creates or updates one integration row per integration type. Change
 * auto-detection is turned off for the loop and restored in finally.
 */
using System.Collections.Generic;
using System.Linq;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using AtualizacaoDataBase.Enumerados;
using Jalritor.Util.AppPortal.Agrotoxico;
using Jalritor.Util.AppPortal.Agrotoxico.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using DespTO = Jalritor.Util.AppPortal.Agrotoxico.Entidades.Diagnostico;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Diagnosticos;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicosPortal
{
    public class Diagnosticos
    {
        /// <summary>
        /// Set only by Importar; the Buscar overloads do not read it.
        /// </summary>
        DataBaseEntities _db;

        public Jalritor.Util.AppPortal.Agrotoxico.Entidades.Diagnostico Buscar(int codDiagnostico)
        {
            try
            {
                return new Jalritor.Util.AppPortal.Agrotoxico.Diagnosticos().Buscar(codDiagnostico);
            }
            catch (System.Exception exc)
            {
                throw new RegraDeNegocioException(exc.Message, exc.InnerException);
            }
        }

        public List<Jalritor.Util.AppPortal.Agrotoxico.Entidades.Diagnostico> Buscar(string filtroDescricao = "", int pagina = 1, int tamanhoPagina = 20)
        {
            try
            {
                // The defaults give page 1 of 20 rows with no description filter; the fixed false
                // is passed as the client's fourth argument.
                return new Jalritor.Util.AppPortal.Agrotoxico.Diagnosticos().Buscar(filtroDescricao, pagina, tamanhoPagina, false);
            }
            catch (System.Exception exc)
            {
                throw new RegraDeNegocioException(exc.Message, exc.InnerException);
            }
        }

        public void Importar(Jalritor.ERP.Dominio.Repositorio.DataBaseEntities db)
        {
            // A null list makes the full overload fetch every diagnosis from the portal.
            this.Importar(db, null);
        }

        public void Importar(Jalritor.ERP.Dominio.Repositorio.DataBaseEntities db, List<DespTO> diagnosticosPortal)
        {
            try
            {
                this._db = db;
                // The plan check throws inside try, so the catch below rewraps it as a new
                // RegraDeNegocioException built from its message and inner exception.
                if (!_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.WS_IMPORTACAO_BULAS))
                    throw new RegraDeNegocioException("Plano não contratado para importar os diagnósticos sugeridos. Entre em contato com o suporte." ).asWarning();

                // Local diagnoses are read once, before the loop. Rows created during this run are
                // not added to this list, so later portal items in the same run cannot match them.
                var diagnosticos = this._db.agrotoxico_TAB_Diagnosticos.ToList();
                if (diagnosticosPortal == null)
                    diagnosticosPortal = new Jalritor.Util.AppPortal.Agrotoxico.Diagnosticos().BuscarTodos(true);
                
                this._db.Configuration.AutoDetectChangesEnabled = false;
                foreach (var itemPortal in diagnosticosPortal)
                {
                    // Matching prefers the stored portal code. Only when that fails is a trimmed,
                    // case-sensitive ordinal description comparison used, so portal "Ferrugem "
                    // matches local " Ferrugem" but not "ferrugem".
                    var diagGravado = diagnosticos.Where(x => x.CodDiagnosticoIntegracaoReceituarioPortal == itemPortal.Cod).FirstOrDefault();
                    if (diagGravado == null)
                        diagGravado = diagnosticos.Where(x => x.Descricao.Trim().Equals(itemPortal.Descricao.Trim())).FirstOrDefault();

                    GravarDiagnosticos gravarDiag = new GravarDiagnosticos(db);
                    Agrotoxicos.Diagnosticos.Entidades.Diagnosticos diag = new Agrotoxicos.Diagnosticos.Entidades.Diagnosticos
                    {
                        Cod = diagGravado != null ? diagGravado.Cod : 0,
                        Descricao = itemPortal.Descricao,
                        NomeComum = itemPortal.NomeComum
                    };

                    // anyIntegracao is true when a local row matched. New diagnoses carry their
                    // integration entries inside diag for Gravar, while existing ones get theirs
                    // created or updated after the save below.
                    bool anyIntegracao = true;
                    if (diagGravado == null)
                    {
                        anyIntegracao = false;
                        foreach (var itemIntegracao in itemPortal.DiagnosticoIntegracoes)
                        {
                            diag.DiagnosticosIntegracoes.Add(new Agrotoxicos.Diagnosticos.Entidades.DiagnosticosIntegracoes
                            {
                                CodigoIntegracao = itemIntegracao.CodigoIntegracao,
                                Descricao = itemIntegracao.Descricao,
                                TipoIntegracao = EnumHelper.RetornaEnum<Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados.TipoIntegracao>((itemIntegracao.TipoIntegracao))
                            });
                        }
                    }

                    // The portal code is stamped after Gravar and persisted by this SaveChanges.
                    // So a row first matched by description, for example to portal Cod 42, is
                    // matched by code on the next import even if its text changes.
                    diagGravado = gravarDiag.Gravar(diag, false);
                    diagGravado.CodDiagnosticoIntegracaoReceituarioPortal = itemPortal.Cod;
                    this._db.SaveChanges();

                    if (anyIntegracao)
                    {
                        foreach (var itemIntegracao in itemPortal.DiagnosticoIntegracoes)
                        {
                            var tipoIntegracao = EnumHelper.RetornaEnum<Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados.TipoIntegracao>((itemIntegracao.TipoIntegracao));
                            // Integration rows are keyed by type alone: the first local row of the
                            // same type has its Cod reused, and otherwise Cod 0 is sent.
                            var diagInt = diagGravado.agrotoxico_TAB_DiagnosticosIntegracoes.Where(x => x.TipoIntegracao == tipoIntegracao).FirstOrDefault();

                            GravarDiagnosticosIntegracoes gravarDiagInt = new GravarDiagnosticosIntegracoes(db);
                            Agrotoxicos.Diagnosticos.Entidades.DiagnosticosIntegracoes diagInteg = new Agrotoxicos.Diagnosticos.Entidades.DiagnosticosIntegracoes
                            {
                                Cod = diagInt != null ? diagInt.Cod : 0,
                                CodDiagnosticos = diagGravado.Cod,
                                CodigoIntegracao = itemIntegracao.CodigoIntegracao,
                                Descricao = itemIntegracao.Descricao,
                                TipoIntegracao = tipoIntegracao
                            };
                            gravarDiagInt.Gravar(diagInteg, false);
                        }
                        // One SaveChanges per diagnosis commits all of its integration rows
                        // together.
                        this._db.SaveChanges();
                    }
                }
            }
            catch (System.Exception exc)
            {
                throw new RegraDeNegocioException(exc.Message, exc.InnerException);
            }
            finally
            {
                // Runs on success and on failure, so the shared context is never left with change
                // auto-detection off.
                this._db.Configuration.AutoDetectChangesEnabled = true;
            }
        }
    }
}
