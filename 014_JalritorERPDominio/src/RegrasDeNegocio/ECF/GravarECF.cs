using Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelPAF;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECF
{
    /// <summary>
    /// Inserts a fiscal printer (ECF) or, with Editar set, updates the one under its Cod, as
    /// GravarEstoqueFisco does for the fiscal stock; the entity's own validation (company, serial,
    /// version, serial not repeated) runs before it is staged.
    /// </summary>
    public class GravarECF
    {
        private DataBaseEntities db;

        public GravarECF(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        public paf_TAB_ECF Gravar(MV_ECF mvECF, bool persisteEntidade)
        {
            try
            {
                paf_TAB_ECF ecf = new paf_TAB_ECF();
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Inserir;

                if (mvECF.Editar)
                {
                    ecf = db.paf_TAB_ECFs.Find(mvECF.Cod);
                    if (ecf == null)
                        throw new RegraDeNegocioException("O ECF não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    tipoDeValidacao = TipoDeValidacao.Alterar;
                }
                else
                {
                    // A new register is dated when it is recorded unless the caller gives the date
                    ecf.DataCadastro = mvECF.DataCadastro ?? DateTime.Now;
                }

                ecf.DataDesativacao = mvECF.DataDesativacao;
                ecf.Descricao = mvECF.Descricao;
                ecf.CodEmpresas = mvECF.CodEmpresas;
                ecf.DataInstalacaoSoftwareBasico = mvECF.DataInstalacaoSoftwareBasico;
                ecf.HoraInstalacaoSoftwareBasico = mvECF.HoraInstalacaoSoftwareBasico;
                ecf.NumeroSerie = mvECF.NumeroSerie;
                ecf.CodECFVersoes = mvECF.CodECFVersoes;
                ecf.IncideAcrescimoDescontoISS = mvECF.IncideAcrescimoDescontoISS;
                ecf.MFDAdicional = mvECF.MFDAdicional;
                ecf.DataFalhaEnvioArquivoEstoqueFisco = mvECF.DataFalhaEnvioArquivoEstoqueFisco;
                ecf.NumeroECF = mvECF.NumeroECF;

                ecf.Validar(tipoDeValidacao, db);

                if (mvECF.Editar)
                    db.Entry(ecf).State = EntityState.Modified;
                else
                    db.paf_TAB_ECFs.Add(ecf);

                if (persisteEntidade)
                    db.SaveChanges();

                return ecf;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
