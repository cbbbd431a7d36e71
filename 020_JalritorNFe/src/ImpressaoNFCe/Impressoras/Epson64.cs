/*
 * Mirrors Epson32 against the 64-bit Epson library, with the same static extern signatures, no
 * fields beyond the file name and no managed behaviour. Each method returns the native Int32
 * result as is. The library loads lazily on the first call, and a 32-bit process loading it gets
 * BadImageFormatException.
 */
using System;
using System.Runtime.InteropServices;

namespace Jalritor.NF_e.ImpressaoNFCe.Impressoras
{
    public class Epson64
    {
        /// <summary>
        /// Must remain a compile-time constant for the DllImport attributes, and it is the only
        /// code line that differs from Epson32.
        /// </summary>
        public const string DLL_EPSON = "InterfaceEpsonNF64.dll";

        /// <summary>
        /// dwTaxa is a C# int, a fixed 32-bit value in either process bitness.
        /// </summary>
        [DllImport(DLL_EPSON)]
        public static extern Int32 ConfiguraTaxaSerial(int dwTaxa);
        /// <summary>
        /// With no CharSet set, pszPorta and the other String parameters go to native code as ANSI
        /// text.
        /// </summary>
        [DllImport(DLL_EPSON)]
        public static extern Int32 IniciaPorta(String pszPorta);
        [DllImport(DLL_EPSON)]
        public static extern Int32 FechaPorta();
        [DllImport(DLL_EPSON)]
        public static extern Int32 ImprimeTexto(String pszTexto);
        [DllImport(DLL_EPSON)]
        public static extern Int32 ImprimeTextoTag(String pszTexto);
        [DllImport(DLL_EPSON)]
        public static extern Int32 FormataTX(String pszTexto, int dwTipoLetra, int dwItalico, int dwSublinhado, int dwExpandido, int dwEnfatizado);
        [DllImport(DLL_EPSON)]
        public static extern Int32 AcionaGuilhotina(int dwTipoCorte);
        /// <summary>
        /// Only a pointer to the array's bytes crosses the boundary, so the native function learns
        /// the count solely from dwTamanho.
        /// </summary>
        [DllImport(DLL_EPSON)]
        public static extern Int32 ComandoTX(byte[] comandoTX, int dwTamanho);
        [DllImport(DLL_EPSON)]
        public static extern Int32 Le_Status();
        [DllImport(DLL_EPSON)]
        public static extern Int32 Le_Status_Gaveta();
        [DllImport(DLL_EPSON)]
        public static extern Int32 ConfiguraCodigoBarras(int dwAltura, int dwLargura, int dwHRI, int dwFonte, int dwMargem);
        [DllImport(DLL_EPSON)]
        public static extern Int32 ImprimeCodigoBarrasCODABAR(String pszCodigo);
        [DllImport(DLL_EPSON)]
        public static extern Int32 ImprimeCodigoBarrasCODE128(String pszCodigo);
        [DllImport(DLL_EPSON)]
        public static extern Int32 ImprimeCodigoBarrasCODE39(String pszCodigo);
        [DllImport(DLL_EPSON)]
        public static extern Int32 ImprimeCodigoBarrasCODE93(String pszCodigo);
        [DllImport(DLL_EPSON)]
        public static extern Int32 ImprimeCodigoBarrasEAN13(String pszCodigo);
        [DllImport(DLL_EPSON)]
        public static extern Int32 ImprimeCodigoBarrasEAN8(String pszCodigo);
        [DllImport(DLL_EPSON)]
        public static extern Int32 ImprimeCodigoBarrasITF(String pszCodigo);
        [DllImport(DLL_EPSON)]
        public static extern Int32 ImprimeCodigoBarrasUPCA(String pszCodigo);
        [DllImport(DLL_EPSON)]
        public static extern Int32 ImprimeCodigoBarrasUPCE(String pszCodigo);
        [DllImport(DLL_EPSON)]
        public static extern Int32 ImprimeCodigoBarrasPDF417(int dwCorrecao, int dwAltura, int dwLargura, int dwColunas, String pszCodigo);
        [DllImport(DLL_EPSON)]
        public static extern Int32 ImprimeCodigoQRCODE(int dwRestauracao, int dwModulo, int dwTipo, int dwVersao, int dwModo, String pszCodigo);
        /// <summary>
        /// Unlike ImprimeCodigoQRCODE, this takes only the file name and data strings, with no
        /// numeric settings.
        /// </summary>
        [DllImport(DLL_EPSON)]
        public static extern Int32 GerarQRCodeArquivo(String pszFileName, String pszDados);

        [DllImport(DLL_EPSON)]
        public static extern Int32 ImprimeBmpEspecial(String pszFileName, int dwX, int dwY, int dwAngulo);

        [DllImport(DLL_EPSON)]
        public static extern Int32 Habilita_Log(int dwEstado, String pszCaminho);
        /// <summary>
        /// All six parameters are strings passed by value as ANSI text. None is an output buffer,
        /// so nothing is copied back.
        /// </summary>
        [DllImport(DLL_EPSON)]
        public static extern Int32 ImprimeCheque(String szIndice, String szValor, String szData, String szPara, String szCidade, String szAdicional);
        [DllImport(DLL_EPSON)]
        public static extern Int32 LeMICR(String pszCodigo);
    }
}
