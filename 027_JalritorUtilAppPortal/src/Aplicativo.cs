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

		_ServidorLiberacaoRemota = 31,

		/// <summary>
		/// Names the web ERP, its APIs and mobile apps give the applications; ERP is the ERP above,
		/// the others take the identifiers after the last one above.
		/// </summary>
		ERP = _ERP,
		AppERP = 32,
		ERP_JALRITOR_API = 33,
		Mobile = 34,
		WebApiMobile = 35,
		GestaoEmpresarialMobile = 36,
		CardapioEscolarAPP = 37,
		AppPortalMobile = 38,
		PortalMobile = 39,
		PortalDeVendasAPI = 40,
		Win7_Mobile = 41,
		WebFullApi_Principal = 42,
		RenoveMobile = 43,
		OsMobile = 44,
		JalritorMobile = 45,
		ExecutavelMobile = 46,
		ErpContabil = 47,
		Entradas = 48,
		ERP_Mobile = 49,
		ERPMobile = 50,
		BoletoVencimento = 51,
		APIMobile = 52,
		ABC = 53,
		EvvavexExpresso = 54,
		GestaoPonto = 55,
		PortalPrestador = 56,
		SaudeOcupacionalNotifica = 57,
		SaudeOcupacionalPortalAcesso = 58,
		Cobranca = 59
	}
}
