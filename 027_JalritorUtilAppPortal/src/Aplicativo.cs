namespace Jalritor.Util.AppPortal
{
	/// <summary>
	/// Aplicativos do grupo Jalritor.
	/// </summary>
	public enum Aplicativo
	{
		/// <summary>
		/// Numeric values are fixed identifiers and are not contiguous, so never renumber or rely
		/// on ordering.
		/// </summary>
		_ERP = 1,
		_Smurf = 11,

		_ERP_NFCe = 13,

		_ERP_PDV_Sinc = 26,

		_1Clic = 15,

		_1Clic_PDV = 17,

		_LMS = 16,

		_ServerPrint = 18,

		_AppPortal = 19,

		_Jalritor_Site = 20,

		_Jalritor_ERP_Importador = 22,

		_Jalritor_ERP_Mobile = 23,

		_Gerenciador_Comunicacao_Web = 24,

		_PortalCliente = 27,

		_1Clic_Chef_Mobile = 28,

		_1Clic_Balanca = 29,

		_1Clic_ChefFit = 30,

		_ServidorLiberacaoRemota = 31
	}
}
