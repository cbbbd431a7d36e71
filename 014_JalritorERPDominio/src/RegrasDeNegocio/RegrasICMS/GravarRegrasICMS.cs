/*
 * Creates or edits an ICMS rule from its MV model, and stores an uploaded file for an existing
 * rule. Gravar copies every field onto a loaded or new TAB_RegrasICMS and validates it. On insert
 * only, it builds the child rows for companies, operation natures, NCM/CEST, fiscal product
 * categories, adjustment codes and clients. Each child row comes from its own writer, built on
 * this same context and called without saving. So one SaveChanges at the end commits the rule and
 * all its children together. With persisteEntidade false nothing is written and the caller must
 * save on the shared context.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Arquivos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Arquivos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Clientes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Empresas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Empresas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NCMCEST;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NCMCEST.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NaturezaOperacao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NaturezaOperacao.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.ProdutosCategoriaFiscal;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.ProdutosCategoriaFiscal.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.Data.Entity;
using System.Web;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.CodigoAjusteFiscal;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS
{
    public class GravarRegrasICMS
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A null db creates a private context; a given one is shared, and it is also handed to
        /// every child writer below.
        /// </summary>
        public GravarRegrasICMS(DataBaseEntities db = null)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }

        /// <summary>
        /// Realiza a gravação ou edição da entidade
        /// </summary>
        /// <param name="mvRegrasICMS">MV com os dados a serem gravados na Entidade</param>
        /// <param name="persisteEntidade">Indica se a gravação deverá se salvar a entidade</param>
        public TAB_RegrasICMS Gravar(MV_RegrasICMS mvRegrasICMS, Boolean persisteEntidade)
        {
            try
            {
                TAB_RegrasICMS tabRegrasICMS = null;
                // The repository uses this class's context, so the next code is taken from the
                // same data the rest of the method works on.
                RepositorioEF<TAB_RegrasICMS> repositorio = new RepositorioEF<TAB_RegrasICMS>() { Context = this._db };

                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Adicionar;

                // Edit mode needs an existing row with mvRegrasICMS.Cod; the code is never changed
                // on edit, and validation switches to the edit rules.
                if (mvRegrasICMS.Edit)
                {
                    tabRegrasICMS = _db.TAB_RegrasICMS.Find(mvRegrasICMS.Cod);

                    if (tabRegrasICMS == null)
                        throw new RegraDeNegocioException("Regra ICMS não encontrada para ser editada.");

                    tipoDeValidacao = TipoDeValidacao.Editar;
                }
                else
                {
                    tabRegrasICMS = new TAB_RegrasICMS();
                    // A new rule gets its Cod from GetNext over the Cod column instead of from the
                    // model, so any Cod the model carries is ignored on insert.
                    tabRegrasICMS.Cod = repositorio.GetNext(x => x.Cod);
                }

                #region Monta a Entidade que sera salva no Banco de Dados

                // Every field is overwritten from the model on both insert and edit, so an edit
                // must send the full rule and not only the changed fields.
                tabRegrasICMS.SubtrairICMdaSTreduzindoBaseST = mvRegrasICMS.SubtrairICMdaSTreduzindoBaseST;
                tabRegrasICMS.CalcularValorFCPBaseCheia = mvRegrasICMS.CalcularValorFCPBaseCheia;
                tabRegrasICMS.Ativo = mvRegrasICMS.Ativo;
                tabRegrasICMS.DesconsiderarIcmsDesoneradoTotalNF = mvRegrasICMS.DesconsiderarIcmsDesoneradoTotalNF;
                tabRegrasICMS.CodigoMotivoDesoneracaoICMS = mvRegrasICMS.CodigoMotivoDesoneracaoICMS;
                tabRegrasICMS.ContribuinteICMS = mvRegrasICMS.ContribuinteICMS;
                tabRegrasICMS.IncluirIPIBaseICMS = mvRegrasICMS.IncluirIPIBaseICMS;
                // A few model fields have different names on the entity: CodInscricaoEstadual goes
                // to InscricaoEstadual, CodTipoPessoa goes to TipoPessoa and TipoBaseCalculoDIFAL
                // goes to TipoBaseCalculoDifal.
                tabRegrasICMS.InscricaoEstadual = mvRegrasICMS.CodInscricaoEstadual;
                tabRegrasICMS.NaoCalcularIPI = mvRegrasICMS.NaoCalcularIPI;
                tabRegrasICMS.NaoIncluirValorFreteBaseICMS = mvRegrasICMS.NaoIncluirValorFreteBaseICMS;
                tabRegrasICMS.NaoIncluirValorFreteBaseIPI = mvRegrasICMS.NaoIncluirValorFreteBaseIPI;
                tabRegrasICMS.NaoConsiderarMVaST = mvRegrasICMS.NaoConsiderarMVaST;
                tabRegrasICMS.NaoSubtrairICMSProprioDaST = mvRegrasICMS.NaoSubtrairICMSProprioDaST;
                tabRegrasICMS.AliquotaFCPICMS = mvRegrasICMS.AliquotaFCPICMS;
                tabRegrasICMS.CodClientesAtividadeFiscal = mvRegrasICMS.CodClientesAtividadeFiscal;
                tabRegrasICMS.CodMensagensDocumentos = mvRegrasICMS.CodMensagensDocumentos;
                tabRegrasICMS.CodProdutos = mvRegrasICMS.CodProdutos;
                tabRegrasICMS.CodRegime = mvRegrasICMS.CodRegime;
                tabRegrasICMS.Origem = mvRegrasICMS.Origem;
                tabRegrasICMS.TipoPessoa = mvRegrasICMS.CodTipoPessoa;
                tabRegrasICMS.Aliquota = mvRegrasICMS.Aliquota;
                tabRegrasICMS.AliquotaST = mvRegrasICMS.AliquotaST;
                tabRegrasICMS.AliquotaICMDiferido = mvRegrasICMS.AliquotaICMDiferido;
                tabRegrasICMS.Base = mvRegrasICMS.Base;
                tabRegrasICMS.BaseST = mvRegrasICMS.BaseST;
                tabRegrasICMS.MVA = mvRegrasICMS.MVA;
                tabRegrasICMS.PercentualCargaTributariaMedia = mvRegrasICMS.PercentualCargaTributariaMedia;
                tabRegrasICMS.CFOP = mvRegrasICMS.CFOP;
                tabRegrasICMS.NCMDefinido = mvRegrasICMS.NCMDefinido;
                tabRegrasICMS.CFOPDestino = mvRegrasICMS.CFOPDestino;
                tabRegrasICMS.CodigoBeneficioFiscal = mvRegrasICMS.CodigoBeneficioFiscal;
                tabRegrasICMS.CodigoAjustePRODEPE = mvRegrasICMS.CodigoAjustePRODEPE;
                tabRegrasICMS.CSOSN = mvRegrasICMS.CSOSN;
                tabRegrasICMS.CST = mvRegrasICMS.CST;
                tabRegrasICMS.Descricao = mvRegrasICMS.Descricao;
                tabRegrasICMS.Mensagem = mvRegrasICMS.Mensagem;
                tabRegrasICMS.Regiao = mvRegrasICMS.Regiao;
                tabRegrasICMS.CodigoDestinoOperacao = mvRegrasICMS.CodigoDestinoOperacao;
                tabRegrasICMS.PrecoAbaixoPauta = mvRegrasICMS.PrecoAbaixoPauta;
                tabRegrasICMS.AliquotaBeneficioFiscal = mvRegrasICMS.AliquotaBeneficioFiscal;
                tabRegrasICMS.TipoCalculoDIFAL = mvRegrasICMS.TipoCalculoDIFAL;
                tabRegrasICMS.NaoCalcularDIFAL = mvRegrasICMS.NaoCalcularDIFAL;
                tabRegrasICMS.FormatoCalculoBaseICMSIPI = mvRegrasICMS.FormatoCalculoBaseICMSIPI;
                tabRegrasICMS.BaseCalculoDIFAL = mvRegrasICMS.BaseCalculoDIFAL;
                tabRegrasICMS.TipoBaseCalculoDifal = mvRegrasICMS.TipoBaseCalculoDIFAL;
                tabRegrasICMS.NaoAplicarCalculoSTNormativa39 = mvRegrasICMS.NaoAplicarCalculoSTNormativa39;
                tabRegrasICMS.NaoDiminuirICMSProprioCalculoICMSSTBaseDupla = mvRegrasICMS.NaoDiminuirICMSProprioCalculoICMSSTBaseDupla;
                tabRegrasICMS.CSTIPI = mvRegrasICMS.CSTIPI;
                // Zero means no framing code: 0 is stored as null, and any other value, e.g. 301,
                // is stored as is.
                tabRegrasICMS.CodigoEnquadramentoIPI = (mvRegrasICMS.CodigoEnquadramentoIPI == 0) ? (int?)null : mvRegrasICMS.CodigoEnquadramentoIPI; ;
                tabRegrasICMS.CalcularFundoReformaRS = mvRegrasICMS.CalcularFundoReformaRS;
                tabRegrasICMS.PercentualFundoReformaRS = mvRegrasICMS.PercentualFundoReformaRS;
                tabRegrasICMS.UtilizarCustoBaseCalculoICMS = mvRegrasICMS.UtilizarCustoBaseCalculoICMS;
                tabRegrasICMS.TipoCustoBaseCalculoICMS = mvRegrasICMS.TipoCustoBaseCalculoICMS;
                tabRegrasICMS.UtilizarCustoBaseCalculoIPI = mvRegrasICMS.UtilizarCustoBaseCalculoIPI;
                tabRegrasICMS.TipoCustoBaseCalculoIPI = mvRegrasICMS.TipoCustoBaseCalculoIPI;
                tabRegrasICMS.CalculoIcmsDesonerado = mvRegrasICMS.CalculoIcmsDesonerado;
                tabRegrasICMS.CodigoCreditoPresumido = mvRegrasICMS.CodigoCreditoPresumido;
                tabRegrasICMS.PercentualCreditoPresumido = mvRegrasICMS.PercentualCreditoPresumido;
                tabRegrasICMS.CodigoBeneficioFiscalReducaoBaseCalculo = mvRegrasICMS.CodigoBeneficioFiscalReducaoBaseCalculo;
                tabRegrasICMS.BuscaAliquotaInterestadualUF = mvRegrasICMS.BuscaAliquotaInterestadualUF;
                tabRegrasICMS.CalcularProtege = mvRegrasICMS.CalcularProtege;
                tabRegrasICMS.EnviarGrupoCombustiveisNFe = mvRegrasICMS.EnviarGrupoCombustiveisNFe;
                #endregion

                #region Valida os dados
                // Validation runs after all fields are set and before the entity is attached, so a
                // failing rule is never added or marked modified.
                tabRegrasICMS.Validar(tipoDeValidacao, this._db);
                
                // An edited entity is marked Modified as a whole, so every column is written on
                // save; a new one is added to the set.
                if (mvRegrasICMS.Edit)
                    _db.Entry(tabRegrasICMS).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_RegrasICMS.Add(tabRegrasICMS);

                #endregion

                #region Dados Filhos
                // Grava o EmpresasRegrasICMS
                if (mvRegrasICMS.EmpresasRegrasICMS.Count > 0 && !mvRegrasICMS.Edit)
                {
                    foreach (MV_EmpresasRegrasICMS mvEmpresasRegrasICMS in mvRegrasICMS.EmpresasRegrasICMS)
                    {
                        // Setting the parent entity itself, and not only its code, lets the child
                        // writer link the row to this rule before anything is saved.
                        mvEmpresasRegrasICMS.TAB_RegrasICMS = tabRegrasICMS;
                        // False stops the child writer from saving, so the child row stays pending
                        // in this context until the single save at the end.
                        TAB_RegrasICMSEmpresas tabEmpresasRegrasICMS = new GravarRegrasICMSEmpresas(this._db).Gravar(mvEmpresasRegrasICMS, false);

                        _db.TAB_RegrasICMSEmpresas.Add(tabEmpresasRegrasICMS);
                    }
                }
                
                #region Grava o NaturezasOperacaoRegrasICMS
                // This list, like the company, NCM/CEST, product category and client lists, is
                // read with no null check, so the model must supply it, even when it is empty.
                if (mvRegrasICMS.NaturezasOperacaoRegrasICMS.Count > 0 && !mvRegrasICMS.Edit)
                {
                    foreach (MV_NaturezasOperacaoRegrasICMS mvNaturezasOperacaoRegrasICMS in mvRegrasICMS.NaturezasOperacaoRegrasICMS)
                    {
                        mvNaturezasOperacaoRegrasICMS.TAB_RegrasICMS = tabRegrasICMS;
                        TAB_RegrasICMSNaturezaOperacao tabNaturezasOperacaoRegrasICMS = new GravarRegrasICMSNaturezaOperacao(this._db).Gravar(mvNaturezasOperacaoRegrasICMS, false);

                        _db.TAB_RegrasICMSNaturezaOperacao.Add(tabNaturezasOperacaoRegrasICMS);
                    }
                }
                #endregion

                #region Grava o NCMCESTRegrasICMS
                if (mvRegrasICMS.NCMCESTRegrasICMS.Count > 0 && !mvRegrasICMS.Edit)
                {
                    foreach (MV_NCMCESTRegrasICMS mvNCMCESTRegrasICMS in mvRegrasICMS.NCMCESTRegrasICMS)
                    {
                        mvNCMCESTRegrasICMS.TAB_RegrasICMS = tabRegrasICMS;
                        TAB_RegrasICMSNCM tabNCMCESTRegrasICMS = new GravarRegrasICMSNCMCEST(this._db).Gravar(mvNCMCESTRegrasICMS, false);

                        _db.TAB_RegrasICMSNCM.Add(tabNCMCESTRegrasICMS);
                    }
                }
                #endregion

                #region Grava o ProdutosCategoriasFiscaisRegrasICMS
                if (mvRegrasICMS.ProdutosCategoriasFiscais.Count > 0 && !mvRegrasICMS.Edit)
                {
                    foreach (MV_ProdutosCategoriaFiscal mvProdutosCategoriaFiscal in mvRegrasICMS.ProdutosCategoriasFiscais)
                    {
                        mvProdutosCategoriaFiscal.TAB_RegrasICMS = tabRegrasICMS;
                        TAB_RegrasICMSProdutosCategoriaFiscal tabProdutosCategoriaFiscal = new GravarProdutosCategoriaFiscal(this._db).Gravar(mvProdutosCategoriaFiscal, false);

                        _db.TAB_RegrasICMSProdutosCategoriaFiscal.Add(tabProdutosCategoriaFiscal);
                    }
                }
                #endregion

                #region Grava o CodigoAjusteFiscalRegrasICMS
                // Only the adjustment code list may be null; a null list is treated the same as an
                // empty one.
                if (mvRegrasICMS.CodigoAjusteFiscalRegrasICMS != null && mvRegrasICMS.CodigoAjusteFiscalRegrasICMS.Count > 0 && !mvRegrasICMS.Edit)
                {
                    foreach (CodigoAjusteFiscal.Entidades.MV_CodigoAjusteFiscalRegrasICMS mvCodigoAjuste in mvRegrasICMS.CodigoAjusteFiscalRegrasICMS)
                    {
                        mvCodigoAjuste.TAB_RegrasICMS = tabRegrasICMS;
                        TAB_RegrasICMSCodigoAjusteFiscal tabCodigoAjuste = new GravarRegrasICMSCodigoAjusteFiscal(this._db).Gravar(mvCodigoAjuste, false);

                        _db.TAB_RegrasICMSCodigoAjusteFiscal.Add(tabCodigoAjuste);
                    }
                }
                #endregion

                #region Grava o Clientes
                if (mvRegrasICMS.ClientesRegrasICMS.Count > 0 && !mvRegrasICMS.Edit)
                {
                    foreach (Clientes.Entidades.MV_ClientesRegrasICMS mvClientes in mvRegrasICMS.ClientesRegrasICMS)
                    {
                        mvClientes.TAB_RegrasICMS = tabRegrasICMS;
                        TAB_RegrasICMSClientes tabClientesRegrasICMS = new GravarRegrasICMSClientes(this._db).Gravar(mvClientes, false);

                        _db.TAB_RegrasICMSClientes.Add(tabClientesRegrasICMS);
                    }
                }
                #endregion

                #endregion

                // One save commits the rule and all pending child rows together; if it throws,
                // none of them is written.
                if (persisteEntidade)
                    _db.SaveChanges();

                return tabRegrasICMS;
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business rule errors are caught and rethrown as a new
                // RegraDeNegocioException with the same message and the original as inner
                // exception; other exceptions pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// Realiza a gravação do arquivo do upload
        /// </summary>
        public void GravarArquivo(MV_ArquivosRegrasICMS arquivo, bool persisteEntidade = true)
        {
            // Declared outside the try so the catch block can use the folder and the saved name.
            string caminhoArquivo = string.Empty;
            string novoNomeArquivo = string.Empty;

            try
            {
                TAB_RegrasICMS regrasICMS = _db.TAB_RegrasICMS.Find(arquivo.CodRegrasICMS);

                if (regrasICMS == null)
                    throw new RegraDeNegocioException("Regra ICMS não encontrada para ser editada.");
                
                // Uses the code from the upload model, which equals the code of the rule found
                // above, e.g. 15 gives ../RegrasICMS/15/.
                caminhoArquivo = String.Format(@"../RegrasICMS/{0}/", arquivo.CodRegrasICMS);
                // The file is written to disk before validation and before the save, and the name
                // that SalvarArquivo returns, not the posted name, is what the rule keeps.
                novoNomeArquivo = ArquivosHelper.SalvarArquivo(arquivo.Arquivo.ArquivoPostado, caminhoArquivo, "");

                // Any earlier file name on the rule is replaced here, and the earlier file is not
                // deleted by this method.
                regrasICMS.NomeArquivo = novoNomeArquivo;
                regrasICMS.Validar(TipoDeValidacao.Editar, this._db);
                _db.Entry(regrasICMS).State = System.Data.Entity.EntityState.Modified;

                // With persisteEntidade false the file is already on disk while the new name waits
                // for the caller's save.
                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch(RegraDeNegocioException ex)
            {
                //Caso ocorra algum erro irá deletar o arquivo para não ocorrer divergência na statusbar
                ArquivosHelper.DeletarArquivo(caminhoArquivo, novoNomeArquivo, null);
                // Only business rule errors trigger the cleanup; for any other exception the saved
                // file is left on disk.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
