// Members of TAB_ConfiguradorCodigoBarrasEtiquetas that the mobile API's label barcode layouts read; the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorCodigoBarrasEtiquetas
    {
        public string Descricao { get; set; }
        /// <summary>
        /// The digits a label's barcode starts with.
        /// </summary>
        public string DigitoInicialCodigoBarras { get; set; }
        public int? TamanhoCodigoBarras { get; set; }
        public int? DigitoInicialProduto { get; set; }
        public int? DigitoFinalProduto { get; set; }
        public int? DigitoInicialReferencia { get; set; }
        public int? DigitoFinalReferencia { get; set; }
        public int? DigitoInicialGradeLote { get; set; }
        public int? DigitoFinalGradeLote { get; set; }
        public int? DigitoInicialValor { get; set; }
        public int? DigitoFinalValor { get; set; }
        public bool? ConverterGradeCodigoExterno { get; set; }
        public CodigoBarrasEtiquetasBuscaPor BuscaPor { get; set; }
    }
}
