/*
 * Declares static P/Invoke entry points into the 32-bit Daruma native library, with no instance
 * state. Every method forwards its arguments and returns the library's Int32 result unchanged. The
 * DLL is loaded on the first call, so a missing file raises DllNotFoundException there rather than
 * at startup. Daruma64 has the same signatures for 64-bit, and the class used must match the
 * process bitness, since a 32-bit DLL cannot load into a 64-bit process.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace Jalritor.NF_e.ImpressaoNFCe.Impressoras
{
    public class Daruma32
    {        
        /// <summary>
        /// Kept as a const because DllImport attribute arguments must be compile-time constants,
        /// and changing it rebinds every extern below at once.
        /// </summary>
        public const string DLL_DARUMA = "DarumaFrameWork32.dll";

        /// <summary>
        /// No CharSet is set, so strings here and below marshal with the DllImport default, ANSI.
        /// </summary>
        [DllImport(DLL_DARUMA)]
        public static extern Int32 eDefinirProduto_Daruma(String sProduto);

        /// <summary>
        /// szRetorno is an output buffer sized from the StringBuilder's capacity. Native code gets
        /// no size argument, so that capacity must be set before the call.
        /// </summary>
        [DllImport(DLL_DARUMA)]
        public static extern Int32 regRetornaValorChave_DarumaFramework(String sProduto, String sChave, StringBuilder szRetorno);

        [DllImport(DLL_DARUMA)]
        public static extern Int32 iEnviarBMP_DUAL_DarumaFramework(String stArqOrigem);

        [DllImport(DLL_DARUMA)]
        public static extern Int32 iImprimirArquivo_DUAL_DarumaFramework(String stPath);

        [DllImport(DLL_DARUMA)]
        public static extern Int32 iAcionarGaveta_DUAL_DarumaFramework();

        /// <summary>
        /// Passed by reference, so native code writes its result into the caller's variable as well
        /// as returning a code.
        /// </summary>
        [DllImport(DLL_DARUMA)]
        public static extern Int32 rStatusGaveta_DUAL_DarumaFramework(ref Int32 iStatusGaveta);

        [DllImport(DLL_DARUMA)]
        public static extern Int32 rStatusDocumento_DUAL_DarumaFramework();

        [DllImport(DLL_DARUMA)]
        public static extern Int32 rStatusImpressora_DUAL_DarumaFramework();

        [DllImport(DLL_DARUMA)]
        public static extern Int32 rConsultaStatusImpressora_DUAL_DarumaFramework(String stIndice, String stTipoRetorno, StringBuilder rRetorno);

        [DllImport(DLL_DARUMA)]
        public static extern Int32 regVelocidade_DUAL_DarumaFramework(String stParametro);

        [DllImport(DLL_DARUMA)]
        public static extern Int32 regTermica_DUAL_DarumaFramework(String stParametro);

        [DllImport(DLL_DARUMA)]
        public static extern Int32 regTabulacao_DUAL_DarumaFramework(String stParametro);

        [DllImport(DLL_DARUMA)]
        public static extern Int32 regPortaComunicacao_DUAL_DarumaFramework(String stParametro);

        [DllImport(DLL_DARUMA)]
        public static extern Int32 regModoGaveta_DUAL_DarumaFramework(String stParametro);

        [DllImport(DLL_DARUMA)]
        public static extern Int32 regLinhasGuilhotina_DUAL_DarumaFramework(String stParametro);

        [DllImport(DLL_DARUMA)]
        public static extern Int32 regEnterFinal_DUAL_DarumaFramework(String stParametro);

        [DllImport(DLL_DARUMA)]
        public static extern Int32 regAguardarProcesso_DUAL_DarumaFramework(String stParametro);               

        [DllImport(DLL_DARUMA)]
        public static extern Int32 iImprimirTexto_DUAL_DarumaFramework(String stTexto, Int32 iTam);

        [DllImport(DLL_DARUMA)]
        public static extern Int32 iAutenticarDocumento_DUAL_DarumaFramework(String stTexto, String stLocal, String stTimeOut);

        [DllImport(DLL_DARUMA)]
        public static extern Int32 regCodePageAutomatico_DUAL_DarumaFramework(String stParametro);

        [DllImport(DLL_DARUMA)]
        public static extern Int32 regZeroCortado_DUAL_DarumaFramework(String stParametro);

        [DllImport(DLL_DARUMA)]
        public static extern Int32 rStatusGuilhotina_DUAL_DarumaFramework();

        [DllImport(DLL_DARUMA)]
        public static extern Int32 iImprimirBMP_DUAL_DarumaFramework(String stArqOrigem);

        [DllImport(DLL_DARUMA)]
        public static extern Int32 eGerarQrCodeArquivo_DUAL_DarumaFramework(String stPath, String stCodigo);

        [DllImport(DLL_DARUMA)]
        public static extern Int32 eBuscarPortaVelocidade_DUAL_DarumaFramework();

        /// <summary>
        /// Both arguments are declared as strings despite their prefix, so numeric values must be
        /// passed as text.
        /// </summary>
        [DllImport(DLL_DARUMA)]
        public static extern Int32 iConfigurarGuilhotina_DUAL_DarumaFramework(String iHabilitar, String iQtdeLinha);
    }
}
