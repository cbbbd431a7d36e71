using System;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados.UtilImportador
{
    static class ConversorHelper
    {

        public static string AjustaValorString(string valor)
        {
            // pt-BR reads "," as the decimal mark, so "1.5" becomes "1,5" and parses as 1.5. A
            // value with a comma keeps its periods as thousands separators: "1.234,56" is 1234.56.
            return valor.Contains(",") ? valor : valor.Replace(".", ",");
        }

        public static decimal Decimal(string valor)
        {
            decimal value;
            // Text that does not parse gives 0 instead of an error.
            return decimal.TryParse(AjustaValorString(valor), System.Globalization.NumberStyles.Number, new System.Globalization.CultureInfo("pt-BR"), out value) ? value : 0;
        }

        public static DateTime? DateNull(string Valor)
        {
            DateTime? data = null;

            DateTime retorno;

            var dataPtBr = System.Globalization.CultureInfo.CreateSpecificCulture("pt-BR");
            var styles = System.Globalization.DateTimeStyles.None;


            // pt-BR puts the day before the month; text that does not parse gives null.
            var resultado = DateTime.TryParse(Valor, dataPtBr, styles, out retorno);
            if (resultado)
                data = retorno;


            return data;
        }


    }
}
