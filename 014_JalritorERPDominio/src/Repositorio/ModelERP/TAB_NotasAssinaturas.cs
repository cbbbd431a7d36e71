/*
 * Records whether a note's document has been signed, by which user and when, and checks it before
 * saving. On insert and update, AjustarCampos clears the signer and date on unsigned rows. It then
 * stamps the linked note's sync control date so the note is saved as changed, and deletion does
 * the same. The field checks require a document and a note, and the duplicate query allows one row
 * per note and document.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_NotasAssinaturas : EntidadeRN, IEntidade
    {
        public int Cod { get; set; }
        public int CodNotas { get; set; }
        public int? CodUsuarios { get; set; }
        public bool Assinado { get; set; }
        public NotasAssinaturasDocumento Documento { get; set; }
        public DateTime? DataAssinatura { get; set; }
        public virtual TAB_Notas TAB_Notas { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
            AtualizarDataControleSincronizacaoNota();
        }

        #region Métodos

        private void AjustarCampos()
        {
            // A user key of 0 is treated as no user.
            if (CodUsuarios == 0)
                CodUsuarios = null;

            // An unsigned row keeps no signer and no date. With Assinado false, a CodUsuarios of 7
            // and a set date both become null.
            if (!Assinado)
            {
                CodUsuarios = null;
                DataAssinatura = null;
            }

            AtualizarDataControleSincronizacaoNota();
        }

        private void ValidarCampos()
        {
            // Casting and comparing with 0 rejects the zero value of the enum and any negative
            // value.
            if (!((NotasAssinaturasDocumento)Documento > 0))
                _inconformidades.Add(new RegraInvalida("Documento não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_NotasAssinaturas>(x => x.Documento)));

            // A note given only as a navigation object, whose key is still 0, still counts as
            // informed.
            if (CodNotas <= 0 && TAB_Notas == null)
                _inconformidades.Add(new RegraInvalida("Nota não informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_NotasAssinaturas>(x => x.CodNotas)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Cod != Cod leaves out the row itself. Note 12 can have one signature row for each
            // Documento value.
            var regra = from ntAs in _db.TAB_NotasAssinaturas
                        where
                            ntAs.Cod != Cod && ntAs.CodNotas == CodNotas
                            && ntAs.Documento == Documento
                        select ntAs;
            if (regra.Any())
                _inconformidades.Add(new RegraInvalida($"Assinatura para essa nota e documento já cadastrada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_NotasAssinaturas>(x => x.CodNotas)));
        }

        private void AtualizarDataControleSincronizacaoNota()
        {
            // Only a loaded note with a key above 0 is stamped, so a note being inserted together
            // with this row is left alone. Setting IsModified makes Entity Framework include
            // DataControleSincronizacao in the update even when only this signature changed.
            if (TAB_Notas != null)
            {
                if (TAB_Notas.Cod > 0)
                {
                    TAB_Notas.DataControleSincronizacao = DateTime.Now;
                    _db.Entry(TAB_Notas).Property(x => x.DataControleSincronizacao).IsModified = true;
                }
            }
        }
        #endregion
    }
}
