// Members of TAB_RomaneiosImagens that the ticket image rules (RegrasDeNegocio/Graos/Romaneio/Imagens)
// read and write; the map leaves the columns to EF's conventions. An image waiting for its ticket
// keeps its bytes, user and temporary date here; once the ticket exists it is written to the ticket's
// folder under NomeArquivo.
using System;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_RomaneiosImagens : EntidadeRN
    {
        public int? CodGraosBalancaCameras { get; set; }
        public TipoImagemRomaneio TipoImagemRomaneio { get; set; }
        public string NomeArquivo { get; set; }
        public DateTime Data { get; set; }
        public DateTime? DataTemporaria { get; set; }
        public byte[] ImagemBytes { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
        }

        private void ValidarCampos()
        {
            // An image belongs to its ticket, or waits for it under the user who captured it.
            if ((CodRomaneio ?? 0) <= 0 && (CodUsuarios ?? 0) <= 0) _inconformidades.Add(new RegraInvalida("Imagem sem romaneio e sem usuário.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RomaneiosImagens>(x => x.CodRomaneio)));
        }
    }
}
