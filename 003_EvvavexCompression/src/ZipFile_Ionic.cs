using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;

namespace Evvavex.Compression
{
    public class ZipFile_Ionic
    {
        /// <summary>
        /// The handler receives the formatted status text, the bytes done, the total bytes and the
        /// remaining time as HH:MM:SS.
        /// </summary>
        public event Action<string, long, long, string> ProgressChanged; // status, bytes transferred, total bytes, tempo restante
        long initialBytesWritten = 0;
        private Stopwatch stopwatch;

        public string CompressDirectory(string pastaOrigem, string arquivoDestino, string excecao)
        {
            // Wraps the single folder in a list, so the missing-folder removal only affects this
            // temporary list.
            return this.CompressDirectory(new List<string> { pastaOrigem }, arquivoDestino, excecao);
        }

        /// <summary>
        /// Returns String.Empty on success and a message otherwise; every exception is caught and
        /// turned into text. The caller's list is changed in place, because folders that do not
        /// exist are removed from it.
        /// </summary>
        public string CompressDirectory(List<string> pastaOrigem, string arquivoDestino, string excecao)
        {
            try
            {
                //pastas que não existem são removidas, para não gerar erro de Directory not found
                for (int i = pastaOrigem.Count - 1; i >= 0; i--)
                    if (!Directory.Exists(pastaOrigem[i]))
                        pastaOrigem.Remove(pastaOrigem[i]);

                // This runs after the missing folders are removed, so it also covers a list where
                // every folder is missing.
                if (pastaOrigem.Count == 0)
                    return "Diretório informado para compactar não foi encontrado.";


                // The progress denominator is the on-disk size of every file in all folders,
                // counted before compression.
                long totalBytesToCompress = 0;
                foreach (var pasta in pastaOrigem)
                {
                    totalBytesToCompress += GetDirectorySize(pasta);
                }
                long totalBytesCompressedSoFar = 0;
                long bytesEntradaAtual = 0;

                // Criar o arquivo ZIP em memória
                using (Ionic.Zip.ZipFile zip = new Ionic.Zip.ZipFile())
                {
                    zip.CompressionLevel = Ionic.Zlib.CompressionLevel.BestCompression;
                    zip.UseZip64WhenSaving = Ionic.Zip.Zip64Option.AsNecessary;
                    // Aumentar buffers para melhor performance
                    zip.BufferSize = 758 * 1024;      // 758KB
                    zip.CodecBufferSize = 128 * 1024; // 128KB

                    // Adicionar diretórios e subdiretórios (recursivo) com walk de directories para não limitar a profundidade
                    // One folder goes to the archive root; several go each under its own name, so
                    // equal relative names in different folders do not clash.
                    foreach (var pasta in pastaOrigem)
                        zip.AddDirectory(pasta, pastaOrigem.Count > 1 ? new DirectoryInfo(pasta).Name : null);

                    // Adicionar evento para monitorar o progresso
                    zip.SaveProgress += (sender, e) =>
                    {
                        // The closure keeps one running total across all entries, so the
                        // percentage covers the whole archive rather than the current entry. Each
                        // event counts the bytes read so far of its entry, so only the growth
                        // since the entry's last event is added.
                        if (e.EventType == Ionic.Zip.ZipProgressEventType.Saving_EntryBytesRead)
                        {
                            totalBytesCompressedSoFar += e.BytesTransferred - bytesEntradaAtual;
                            bytesEntradaAtual = e.BytesTransferred;
                            FormatProgress(totalBytesCompressedSoFar, totalBytesToCompress);
                        }
                        else if (e.EventType == Ionic.Zip.ZipProgressEventType.Saving_AfterWriteEntry)
                        {
                            bytesEntradaAtual = 0;
                        }
                        else if (e.EventType == Ionic.Zip.ZipProgressEventType.Saving_Completed)
                        {
                            stopwatch.Stop();
                        }
                    };


                    // Criar um Stopwatch para medir o tempo de resposta
                    stopwatch = Stopwatch.StartNew();
                    zip.Save(arquivoDestino);
                }

                //remove as exceção, caso existam
                if (!String.IsNullOrEmpty(excecao))
                {
                    // Exclusions are applied afterwards: the saved archive is reopened, matching
                    // entries are removed, and the archive is saved again.
                    using (Ionic.Zip.ZipFile zip = Ionic.Zip.ZipFile.Read(arquivoDestino))
                    {
                        bool permissao = true;
                        List<Ionic.Zip.ZipEntry> excecoesEncontradas = new List<Ionic.Zip.ZipEntry>();
                        // Patterns are separated by ';'. A pattern containing "*." matches by
                        // extension: "*.log" compares ".log" with the text from the entry name's
                        // last dot. Any other pattern matches the last path segment or a whole
                        // folder name in the path, so "bin" matches "src/bin/a.dll" but not
                        // "src/robin/a.dll".
                        String[] pastaExececoes = excecao.Split(';');

                        foreach (var item in zip)
                        {
                            zip.ReadProgress += ReadProgress;
                            permissao = false;

                            foreach (var pasta in pastaExececoes)
                            {
                                if (pasta.Contains("*."))
                                {
                                    if (item.FileName.Contains("."))
                                    {
                                        string ext = item.FileName.Substring(item.FileName.LastIndexOf("."));

                                        // string.Equals is ordinal here, so ".LOG" does not match
                                        // "*.log".
                                        if (ext.Equals(pasta.Substring(1)))
                                        {
                                            permissao = true;
                                            break;
                                        }
                                    }
                                }
                                else
                                {
                                    String directory = item.FileName;
                                    if (directory.Contains("/"))
                                    {
                                        directory = directory.Substring(directory.LastIndexOf('/') + 1);
                                    }

                                    if (directory.Equals(pasta) || ("/" + item.FileName).Contains(String.Format("/{0}/", pasta)))
                                    {
                                        permissao = true;
                                        break;
                                    }
                                }
                            }

                            if (permissao)
                            {
                                excecoesEncontradas.Add(item);
                            }
                        }

                        if (excecoesEncontradas.Count > 0)
                        {
                            // Entries are removed only after enumeration finishes, because
                            // changing the collection inside the foreach would break the
                            // enumerator.
                            for (int i = excecoesEncontradas.Count - 1; i >= 0; i--)
                            {
                                zip.RemoveEntry(excecoesEncontradas[i]);
                            }

                            zip.SaveProgress += SaveProgress;
                            // Save without a file name writes back to the file it was read from.
                            zip.Save();
                        }

                    }
                }

                // Permissions are granted only on the success path, after any second save.
                Util.IO.FileHelper.GrantModifyPermissionToAllUsers(arquivoDestino);

                return String.Empty;
            }
            catch (Exception ex)
            {
                return String.Format("Ocorreu um erro ao compartar. {0}", ex.Message);
            }
        }

        /// <summary>
        /// Compacta um arquivo para uma extensão zip.
        /// </summary>
        /// <param name="arquivoOrigem">arquivo para ser compactado.</param>
        /// <param name="arquivoDestino">arquivo de destino.</param>
        public void CompressFile(string arquivoOrigem, string arquivoDestino)
        {
            using (Ionic.Zip.ZipFile zip = new Ionic.Zip.ZipFile(arquivoDestino))
            {
                // Adicionar o arquivo ao ZIP
                zip.CompressionLevel = Ionic.Zlib.CompressionLevel.Level3;//alterado para melhor desempenho e velocidade
                zip.ParallelDeflateThreshold = -1;//isso faz com que os dados não possam ser compactados paralelamente, evitando o erro de "no room in the buffer"
                // An empty directory name places the file at the archive root without its source
                // folders. An existing destination is read first, and an entry of the same name in it
                // is replaced.
                zip.UpdateFile(arquivoOrigem, "");
                zip.UseZip64WhenSaving = Ionic.Zip.Zip64Option.AsNecessary;
                // Aumentar buffers para melhor performance
                zip.BufferSize = 758 * 1024;      // 758KB
                zip.CodecBufferSize = 128 * 1024; // 128KB

                stopwatch = Stopwatch.StartNew();
                zip.SaveProgress += SaveProgress;

                // Salvar o ZIP
                zip.Save(arquivoDestino);
            }
        }

        public void DecompressFile(string arquivoOrigem, string diretorioDestino)
        {
            using (Ionic.Zip.ZipFile zip = Ionic.Zip.ZipFile.Read(arquivoOrigem))
            {
                string diretorioBase = GetFullDirectoryPath(diretorioDestino);
                foreach (var entry in zip)
                {
                    // Every entry is checked before anything is extracted, so no file is written
                    // when even one entry resolves outside the destination.
                    string destinoEntrada = Path.GetFullPath(Path.Combine(diretorioBase, entry.FileName));
                    // The base path always ends with a separator, so a sibling such as "C:\out2"
                    // does not pass the prefix check for "C:\out".
                    if (!destinoEntrada.StartsWith(diretorioBase, StringComparison.OrdinalIgnoreCase))
                        throw new InvalidDataException(String.Format("A entrada '{0}' está fora do diretório de destino.", entry.FileName));
                }

                foreach (var entry in zip)
                {
                    // The sum of uncompressed sizes is the denominator for extraction progress.
                    totalBytesToExtract += entry.UncompressedSize;
                }

                stopwatch = Stopwatch.StartNew();
                zip.ExtractProgress += ExtractProgress;
                zip.StatusMessageTextWriter = Console.Out;
                zip.ExtractAll(diretorioDestino, Ionic.Zip.ExtractExistingFileAction.OverwriteSilently);
            }
        }

        #region Private Methods

        private static long totalBytesToExtract = 0;
        private static long bytesExtractedSoFar = 0;
        /// <summary>
        /// Evento utilizado para monotorar a descompactação
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ExtractProgress(object sender, Ionic.Zip.ExtractProgressEventArgs e)
        {
            switch (e.EventType)
            {
                case Ionic.Zip.ZipProgressEventType.Extracting_AfterExtractEntry:
                    // The counter advances only when an entry completes. While an entry is being
                    // written, the reported value stays at the total of the entries before it.
                    bytesExtractedSoFar += e.CurrentEntry.UncompressedSize;
                    break;
                case Ionic.Zip.ZipProgressEventType.Extracting_EntryBytesWritten:
                    FormatProgress(bytesExtractedSoFar, totalBytesToExtract);
                    break;
                case Ionic.Zip.ZipProgressEventType.Extracting_AfterExtractAll:
                    // These fields are static, so they are reset here to let the next extraction
                    // start from zero.
                    totalBytesToExtract = 0;
                    bytesExtractedSoFar = 0;
                    stopwatch.Stop();
                    break;
            }
        }

        /// <summary>
        /// Evento utilizado para monotorar a compactação
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SaveProgress(object sender, Ionic.Zip.SaveProgressEventArgs e)
        {
            if (e.EventType == Ionic.Zip.ZipProgressEventType.Saving_EntryBytesRead)
            {
                // Unlike the closure in CompressDirectory, this reports the figures the event
                // carries, without its own accumulation.
                FormatProgress(e.BytesTransferred, e.TotalBytesToTransfer);
            }
            else if (e.EventType == Ionic.Zip.ZipProgressEventType.Saving_Completed)
            {
                stopwatch.Stop();
            }
        }
        private void ReadProgress(object sender, Ionic.Zip.ReadProgressEventArgs e)
        {
            if (e.EventType == Ionic.Zip.ZipProgressEventType.Reading_ArchiveBytesRead)
            {
                FormatProgress(e.BytesTransferred, e.TotalBytesToTransfer);
            }
        }
        private void FormatProgress(long bytesTransferred, long totalBytes)
        {
            // Values above 1 MiB are shown in MB with two decimals; for example, 1572864 becomes
            // "1.50 MB".
            string sizeTransferred = bytesTransferred > 1024 * 1024
                ? string.Format("{0:0.00} MB", bytesTransferred / (1024.0 * 1024.0))
                : string.Format("{0} bytes", bytesTransferred);

            string sizeTotal = totalBytes > 1024 * 1024
                ? string.Format("{0:0.00} MB", totalBytes / (1024.0 * 1024.0))
                : string.Format("{0} bytes", totalBytes);

            // Calcula o tempo restante estimado
            double progresso = (double)bytesTransferred / (double)totalBytes;
            TimeSpan elapsed = stopwatch.Elapsed;
            // Remaining time is elapsed divided by the fraction done, minus elapsed. For example,
            // 30 s at 25% gives 120 s - 30 s = 90 s.
            TimeSpan tempoRestante = TimeSpan.FromTicks((long)(elapsed.Ticks / progresso - elapsed.Ticks));

            string timeStr = FormatTime(tempoRestante);

            string statusMessage = string.Format("{0} de {1} ({2:0.00}%) - Tempo Restante: {3}",
                sizeTransferred,
                sizeTotal,
                (bytesTransferred * 100.0) / totalBytes,
                timeStr);

            ProgressChanged?.Invoke(statusMessage, bytesTransferred, totalBytes, timeStr);
        }

        private string FormatTime(TimeSpan time)
        {
            // Only the Hours component is printed, so whole days are dropped: 26 hours shows as
            // "02".
            return string.Format("{0:D2}:{1:D2}:{2:D2}", time.Hours, time.Minutes, time.Seconds);
        }

        private static string GetFullDirectoryPath(string dirPath)
        {
            string fullPath = Path.GetFullPath(String.IsNullOrEmpty(dirPath) ? "." : dirPath);
            // The trailing separator makes the prefix check in DecompressFile compare whole folder
            // names.
            if (!fullPath.EndsWith(Path.DirectorySeparatorChar.ToString()) && !fullPath.EndsWith(Path.AltDirectorySeparatorChar.ToString()))
                fullPath += Path.DirectorySeparatorChar;
            return fullPath;
        }

        private long GetDirectorySize(string dirPath)
        {
            long directorySize = 0;

            var dir = new DirectoryInfo(dirPath);
            // AllDirectories sums the files at every depth, matching the recursive AddDirectory.
            foreach (var file in dir.GetFiles("*", SearchOption.AllDirectories))
            {
                directorySize += file.Length;
            }

            return directorySize;
        }

        #endregion
    }
}
