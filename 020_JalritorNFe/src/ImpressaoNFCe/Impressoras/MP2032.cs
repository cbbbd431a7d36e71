/*
 * Declares the native entry points of the 32-bit printer library so managed code can configure the
 * printer, open and close a port, send text and raw commands, cut paper, read status, and print
 * barcodes, QR codes and bitmaps. Each method is a static extern stub. The runtime loads the
 * library and binds an entry point only on the first call, so a missing DLL or export shows up as
 * an exception at that call.
 */
using System;
using System.Runtime.InteropServices;

namespace Jalritor.NF_e.ImpressaoNFCe.Impressoras
{
    /// <summary>
    /// Platform Invoke declarations for the 32-bit Bematech library (MP2032.dll), with the
    /// functions the NFC-e printing calls. Every function returns an Int32 status (1 = success).
    /// </summary>
    public class MP2032
    {
        /// <summary>
        /// This must be a const because DllImport accepts only compile-time constants. The named
        /// library can be loaded only into a 32-bit process.
        /// </summary>
        public const string DLL_BEMATECH = "MP2032.dll";

        /// <summary>
        /// No CharSet or CallingConvention is set, so the string parameters below are marshaled
        /// with the default ANSI setting and calls use the platform default convention. The native
        /// signatures must match both.
        /// </summary>
        [DllImport(DLL_BEMATECH)]
        public static extern Int32 ConfiguraModeloImpressora(int iModeloImpressora);
        [DllImport(DLL_BEMATECH)]
        public static extern Int32 IniciaPorta(String sPorta);
        [DllImport(DLL_BEMATECH)]
        public static extern Int32 FechaPorta();
        [DllImport(DLL_BEMATECH)]
        public static extern Int32 FormataTX(String sTexto, int iTipoLetra, int iItalico, int iSublinhado, int iExpandido, int iEnfatizado);
        [DllImport(DLL_BEMATECH)]
        public static extern Int32 ComandoTX(String sComando, int iTamanho);
        [DllImport(DLL_BEMATECH)]
        public static extern Int32 AcionaGuilhotina(int iModo);
        [DllImport(DLL_BEMATECH)]
        public static extern Int32 Le_Status();
        [DllImport(DLL_BEMATECH)]
        public static extern Int32 ConfiguraCodigoBarras(int iAltura, int iLargura, int iPosicaoCaracteres, int iFonte, int iMargem);
        [DllImport(DLL_BEMATECH)]
        public static extern Int32 ImprimeCodigoQRCODE(int iErrorCorrectionLevel, int iModuleSize, int iCodeType, int iQRCodeVersion, int iEncodingModes, String sCodigo);
        [DllImport(DLL_BEMATECH)]
        public static extern Int32 ImprimeBitmap(String sArquivo, int iModo);
        [DllImport(DLL_BEMATECH)]
        public static extern Int32 ImprimeBmpEspecial(String sArquivo, int iEscalaX, int iEscalaY, int iAngulo);
    }
}
