/*
 * Gzip-compresses and decompresses byte arrays and strings entirely in memory through the
 * framework's GZipStream. Each call builds its own stream chain and returns a new array or string,
 * so no state is shared between calls. Strings travel as UTF-8, the default of StreamWriter and
 * StreamReader, so CompressString pairs with DecompressString.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;

namespace Evvavex.Compression
{
    public class GZipStream
    {
        public byte[] CompressByte(byte[] data)
        {
            using (var msCompressed = new System.IO.MemoryStream())
            {
                using (var gzs = new System.IO.Compression.GZipStream(msCompressed, CompressionMode.Compress))
                {
                    gzs.Write(data, 0, data.Length);
                }

                return msCompressed.ToArray();
            }
        }

        public byte[] CompressString(String data)
        {
            using (var msCompressed = new System.IO.MemoryStream())
            {
                using (var gzs = new System.IO.Compression.GZipStream(msCompressed, CompressionMode.Compress))
                {
                    // Disposing the writer flushes its buffered text into the gzip stream, which
                    // the outer using then closes.
                    using (StreamWriter writer = new StreamWriter(gzs))
                    {
                        writer.Write(data);
                    }
                }

                return msCompressed.ToArray();
            }
        }

        public byte[] DecompressByte(byte[] data)
        {
            using (var memoryStreamDecompress = new MemoryStream(data))
            {
                using (var gzipStream = new System.IO.Compression.GZipStream(memoryStreamDecompress, CompressionMode.Decompress))
                {
                    using (var memoryStreamUnziped = new MemoryStream())
                    {
                        // CopyTo decompresses until the end of the gzip data, so output of any
                        // size is collected.
                        gzipStream.CopyTo(memoryStreamUnziped);
                        return memoryStreamUnziped.ToArray();
                    }
                }
            }
        }

        public String DecompressString(byte[] data)
        {
            using (var memoryStreamDecompress = new MemoryStream(data))
            {
                using (var gzipStream = new System.IO.Compression.GZipStream(memoryStreamDecompress, CompressionMode.Decompress))
                {
                    using (StreamReader streamReader = new StreamReader(gzipStream))
                    {
                        return streamReader.ReadToEnd();
                    }
                }
            }
        }
    }
}
