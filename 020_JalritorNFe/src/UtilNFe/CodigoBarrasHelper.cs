/*
 * Validates a barcode by recomputing its last digit as a modulo-10 check digit over the other
 * digits and comparing the two.
 */
using Jalritor.Util;

namespace Jalritor.NF_e.UtilNFe
{
	public static class CodigoBarrasHelper
	{
		/// <summary>
		/// Método que valida o código de barras da boleta
		/// </summary>
		public static bool Validar(string codigoBarras)
		{
			if (ConversorHelper.Long(codigoBarras) == 0)
				return false;
			var codigo = codigoBarras.Substring(0, codigoBarras.Length - 1);
			var digitoVerificador = ConversorHelper.Int(codigoBarras.Substring(codigoBarras.Length - 1, 1));
			var dv = 0;
			var peso = 3;
			var parcela = 0;
			var soma = 0;
			var resto = 0;
			// Weights alternate 3 and 1 from the rightmost body digit. For "1236", the body "123"
			// gives 9+2+3=14 and a remainder of 4, so dv is 6 and the code validates.
			for (int i = codigo.Length - 1; i >= 0; i += -1)
			{
				parcela = ConversorHelper.Int(codigo.Substring(i, 1)) * peso;
				soma += parcela;
				peso = peso == 3 ? 1 : 3;
			}
			resto = soma % 10;
			switch (resto)
			{
				case 0:
					dv = 0;
					break;
				default:
					dv = 10 - resto;
					break;
			}
			if (digitoVerificador == dv)
				return true;
			else
				return false;
		}
	}
}
