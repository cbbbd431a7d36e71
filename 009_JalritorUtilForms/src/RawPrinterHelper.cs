/*
 * Writes a byte sequence to a named printer unchanged, for commands such as opening a cash drawer.
 * SendBytesToPrinter chooses by platform. On Unix or macOS it pipes the bytes into lp with the raw
 * option and reports lp's exit code. Elsewhere it opens the printer through winspool, starts a RAW
 * document and one page, and writes the bytes, counting success only when every byte was written.
 * The nested try/finally blocks end the document and close the handle in reverse order of opening,
 * even when a step fails.
 */
using System;
using System.Diagnostics;
using System.Runtime.InteropServices;

namespace Jalritor.Util.Forms
{
    /// <summary>
    /// Sends bytes straight to a printer, past its driver, as thermal printers take their
    /// commands. On Windows through the spooler (winspool.drv); on Unix through CUPS (lp -o raw).
    /// </summary>
    public static class RawPrinterHelper
    {
        public static class ComandosImpTermica
        {
            /// <summary>
            /// ESC p 0: the pulse on pin 2 that opens the cash drawer wired to the printer.
            /// </summary>
            public static bool abrirGaveta(string impressora)
            {
                // The result is SendBytesToPrinter's, so false means the printer did not take the
                // command.
                return SendBytesToPrinter(impressora, new byte[] { 27, 112, 0, 25, 250 });
            }
        }

        /// <summary>
        /// A class with sequential layout is passed by reference, matching the native structure's
        /// three string pointers in order; CharSet.Unicode pairs it with the wide-character entry
        /// points.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        private class DOCINFO
        {
            public string pDocName;
            public string pOutputFile;
            public string pDataType;
        }

        [DllImport("winspool.drv", CharSet = CharSet.Unicode, SetLastError = true)]
        private static extern bool OpenPrinter(string pPrinterName, out IntPtr phPrinter, IntPtr pDefault);

        [DllImport("winspool.drv", SetLastError = true)]
        private static extern bool ClosePrinter(IntPtr hPrinter);

        [DllImport("winspool.drv", CharSet = CharSet.Unicode, SetLastError = true)]
        private static extern bool StartDocPrinter(IntPtr hPrinter, int level, [In] DOCINFO pDocInfo);

        [DllImport("winspool.drv", SetLastError = true)]
        private static extern bool EndDocPrinter(IntPtr hPrinter);

        [DllImport("winspool.drv", SetLastError = true)]
        private static extern bool StartPagePrinter(IntPtr hPrinter);

        [DllImport("winspool.drv", SetLastError = true)]
        private static extern bool EndPagePrinter(IntPtr hPrinter);

        [DllImport("winspool.drv", SetLastError = true)]
        private static extern bool WritePrinter(IntPtr hPrinter, byte[] pBytes, int dwCount, out int dwWritten);

        /// <summary>
        /// True when the printer took all the bytes.
        /// </summary>
        public static bool SendBytesToPrinter(string impressora, byte[] bytes)
        {
            if (Environment.OSVersion.Platform == PlatformID.Unix || Environment.OSVersion.Platform == PlatformID.MacOSX)
            {
                // The printer name is wrapped in quotes so a name with spaces stays one argument.
                var inicio = new ProcessStartInfo("lp", "-d \"" + impressora + "\" -o raw") { UseShellExecute = false, RedirectStandardInput = true, CreateNoWindow = true };
                using (var processo = Process.Start(inicio))
                {
                    processo.StandardInput.BaseStream.Write(bytes, 0, bytes.Length);
                    // Closing standard input marks the end of the data; until then lp keeps
                    // reading and WaitForExit would not return.
                    processo.StandardInput.Close();
                    processo.WaitForExit();
                    return processo.ExitCode == 0;
                }
            }

            IntPtr printer;
            // If the printer cannot be opened the result is false, and nothing has been started
            // that needs closing.
            if (!OpenPrinter(impressora.Normalize(), out printer, IntPtr.Zero))
                return false;
            try
            {
                // Level 1 with data type RAW has the spooler pass the bytes to the printer without
                // driver processing.
                if (!StartDocPrinter(printer, 1, new DOCINFO { pDocName = "Comando", pDataType = "RAW" }))
                    return false;
                try
                {
                    int escritos;
                    StartPagePrinter(printer);
                    // A write that reports success but takes fewer bytes than sent still fails;
                    // for example, 3 of 5 bytes gives false.
                    bool ok = WritePrinter(printer, bytes, bytes.Length, out escritos) && escritos == bytes.Length;
                    EndPagePrinter(printer);
                    return ok;
                }
                finally
                {
                    EndDocPrinter(printer);
                }
            }
            finally
            {
                ClosePrinter(printer);
            }
        }
    }
}
