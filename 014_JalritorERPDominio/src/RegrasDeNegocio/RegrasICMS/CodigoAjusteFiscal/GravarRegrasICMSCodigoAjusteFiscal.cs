/*
 * Saves one fiscal adjustment code entry of an ICMS rule from its MV_ model, updating an existing
 * row when Edit is set and adding a new one otherwise. The row is filled from the model, validated
 * for edit or insertion against the same context, then marked modified or added, and saved only
 * when persisteEntidade is true. Business-rule failures are rethrown with the same message,
 * wrapping the original.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.CodigoAjusteFiscal.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.CodigoAjusteFiscal
{
    public class GravarRegrasICMSCodigoAjusteFiscal
    {
        DataBaseEntities _db;

        public GravarRegrasICMSCodigoAjusteFiscal(DataBaseEntities db = null)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }

        public TAB_RegrasICMSCodigoAjusteFiscal Gravar(MV_CodigoAjusteFiscalRegrasICMS codigoAjusteFiscalRegrasICMS, bool persisteEntidade)
        {
            try
            {
                TAB_RegrasICMSCodigoAjusteFiscal regrasICMSCodigoAjusteFiscal;

                Util.TipoDeValidacao tipoDeValidacao;

                // Edit selects both where the row comes from and the validation type: an existing
                // row found by Cod, or a new one.
                if (codigoAjusteFiscalRegrasICMS.Edit)
                {
                    regrasICMSCodigoAjusteFiscal = _db.TAB_RegrasICMSCodigoAjusteFiscal.Find(codigoAjusteFiscalRegrasICMS.Cod);
                    tipoDeValidacao = Util.TipoDeValidacao.Edicao;
                }
                else
                {
                    regrasICMSCodigoAjusteFiscal = new TAB_RegrasICMSCodigoAjusteFiscal();
                    tipoDeValidacao = Util.TipoDeValidacao.Insercao;
                }

                // An attached rule entity is linked through the navigation property instead of
                // copying CodRegrasICMS, so the key comes from that entity when saved.
                if (codigoAjusteFiscalRegrasICMS.TAB_RegrasICMS != null)
                    regrasICMSCodigoAjusteFiscal.TAB_RegrasICMS = codigoAjusteFiscalRegrasICMS.TAB_RegrasICMS; //usado por causa do funcionamento if input.ID > 0 em erp api
                else
                    regrasICMSCodigoAjusteFiscal.CodRegrasICMS = codigoAjusteFiscalRegrasICMS.CodRegrasICMS;

                regrasICMSCodigoAjusteFiscal.Cod = codigoAjusteFiscalRegrasICMS.Cod;
                regrasICMSCodigoAjusteFiscal.CodigoAjusteFiscal = codigoAjusteFiscalRegrasICMS.CodigoAjusteFiscal;
                regrasICMSCodigoAjusteFiscal.AliquotaCreditoAjuste = codigoAjusteFiscalRegrasICMS.AliquotaCreditoAjuste;

                regrasICMSCodigoAjusteFiscal.Validar(tipoDeValidacao, _db);

                // Edited rows are marked Modified so every column is updated; new rows are added
                // to the set for insertion.
                if (codigoAjusteFiscalRegrasICMS.Edit)
                    _db.Entry(regrasICMSCodigoAjusteFiscal).State = EntityState.Modified;
                else
                    _db.TAB_RegrasICMSCodigoAjusteFiscal.Add(regrasICMSCodigoAjusteFiscal);

                if (persisteEntidade)
                    _db.SaveChanges();

                return regrasICMSCodigoAjusteFiscal;
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException e)
            {
                throw new Util.UI.Mensagens.Exception.RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
