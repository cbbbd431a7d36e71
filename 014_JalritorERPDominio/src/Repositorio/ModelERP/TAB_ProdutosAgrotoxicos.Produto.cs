// Members of TAB_ProdutosAgrotoxicos that the product, price, sale and purchase rules read and write; the map
// leaves them to EF's conventions (a column of the same name).
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosAgrotoxicos : EntidadeRN, IEntidade
    {
        public string ArquivoFichaEmergencia { get; set; }
        public DateTime? DataArquivoFichaEmergencia { get; set; }

        /// <summary>
        /// Runs the validation of the given kind through the rule base (EntidadeRN).
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
        public string NumeroONU { get; set; }
        public string ClassificacaoToxicologica { get; set; }
        public string ClasseRisco { get; set; }
        public string SubClasse { get; set; }
        public string GrupoEmbalagens { get; set; }
        public string Complemento { get; set; }
        public string DescricaoOnu { get; set; }
        public int? QuantidadeEmbalagensLimitada { get; set; }
    }
}
