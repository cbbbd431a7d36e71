/*
 * Writes certificates to the database in two ways: a full insert or update copied from
 * MV_Certificado, and a narrower update that only swaps the digital certificate and its active
 * state. Both look up the stored row by Cod when updating, run the entity's own validation before
 * staging changes, and turn a RegraDeNegocioException into a new one with the same message; other
 * exception types pass through unwrapped.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Certificados
{
    using Repositorio;
    using Repositorio.ModelERP;
    using System.Data.Entity;
    using Entidades;
    using Util.UI.Mensagens.Exception;

    public class GravarCertificado
    {
        private DataBaseEntities _db;

        public GravarCertificado(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// With persisteEntidade false the row is only staged in the context, and nothing reaches
        /// the database until the caller calls SaveChanges on that same context, so callers that
        /// defer saving should pass in a shared context.
        /// </summary>
        public TAB_BancosCertificados Gravar(MV_Certificado mvCertificado, bool persisteEntidade)
        {
            try
            {
                var certificado = new TAB_BancosCertificados();
                var tipoValidacao = Util.TipoDeValidacao.Insert;
                // Edit decides both the validation kind and whether the row is fetched or newly
                // created; a missing row on edit stops the update with a message asking for a new
                // search.
                if (mvCertificado.Edit)
                {
                    tipoValidacao = Util.TipoDeValidacao.Update;
                    certificado = _db.TAB_BancosCertificados.Find(mvCertificado.Cod);
                    if (certificado == null)
                        throw new RegraDeNegocioException("O certificado não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                }

                // Every listed field is overwritten on both paths, so a null byte array or date in
                // the view model clears the stored value on update.
                certificado.CodBancos = mvCertificado.CodBancos;
                certificado.CodEmpresas = mvCertificado.CodEmpresas;
                certificado.CodCidades = mvCertificado.CodCidades;
                certificado.Estado = mvCertificado.Estado;
                certificado.Email = mvCertificado.Email;
                certificado.DataCriacao = mvCertificado.DataCriacao;
                certificado.DataVencimento = mvCertificado.DataVencimento;
                certificado.Status = mvCertificado.Status;
                certificado.Ativo = mvCertificado.Ativo;
                certificado.RequisicaoCertificado = mvCertificado.RequisicaoCertificado;
                certificado.PrivateKey = mvCertificado.PrivateKey;
                certificado.PublicKey = mvCertificado.PublicKey;
                certificado.ClientIDItau = mvCertificado.ClientIDItau;
                certificado.TokenTemporarioItau = mvCertificado.TokenTemporarioItau;
                certificado.ChaveSessaoItau = mvCertificado.ChaveSessaoItau;
                certificado.NumeroBanco = mvCertificado.NumeroBanco;
                certificado.CertificadoDigital = mvCertificado.CertificadoDigital;
                // Validation sees the new values and runs before the row is added or marked, so a
                // failure leaves nothing staged.
                certificado.Validar(tipoValidacao, _db);

                // The fetched row is already tracked; marking it Modified makes the save write all
                // of its columns, not just the changed ones.
                if (mvCertificado.Edit)
                    _db.Entry(certificado).State = EntityState.Modified;
                else
                    _db.TAB_BancosCertificados.Add(certificado);

                if (persisteEntidade)
                    _db.SaveChanges();

                return certificado;
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }

        /// <summary>
        /// excluirCertificado true clears the digital certificate and sets Ativo false and Status
        /// "Inativo"; false stores the new certificate, dates and private key and sets Ativo true
        /// and Status "Ativo". This method always saves immediately.
        /// </summary>
        public TAB_BancosCertificados GravarCertificadoDigital(MV_Certificado mvCertificado, bool excluirCertificado)
        {
            try
            {
                var certificado = new TAB_BancosCertificados();
                var tipoValidacao = Util.TipoDeValidacao.Update;

                certificado = _db.TAB_BancosCertificados.Find(mvCertificado.Cod);
                if (certificado == null)
                    throw new RegraDeNegocioException("O certificado não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                if (excluirCertificado)
                {
                    certificado.CertificadoDigital = null;
                    certificado.Ativo = false;
                    certificado.Status = "Inativo";
                }
                else
                {
                    certificado.Ativo = true;
                    certificado.Status = "Ativo";
                    certificado.CertificadoDigital = mvCertificado.CertificadoDigital;
                    certificado.DataVencimento = mvCertificado.DataVencimento;
                    certificado.DataCriacao = mvCertificado.DataCriacao;
                    certificado.PrivateKey = mvCertificado.PrivateKey;
                }
                certificado.Validar(tipoValidacao, _db);
                // All six columns are flagged even when a branch left them unchanged, so with
                // excluirCertificado true the stored PrivateKey and dates are written back with
                // their current values.
                _db.Entry(certificado).Property(x => x.Status).IsModified = true;
                _db.Entry(certificado).Property(x => x.Ativo).IsModified = true;
                _db.Entry(certificado).Property(x => x.PrivateKey).IsModified = true;
                _db.Entry(certificado).Property(x => x.CertificadoDigital).IsModified = true;
                _db.Entry(certificado).Property(x => x.DataCriacao).IsModified = true;
                _db.Entry(certificado).Property(x => x.DataVencimento).IsModified = true;

                _db.SaveChanges();

                return certificado;
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
