using System;
using System.IO;
using System.IO.Compression;

namespace bradavel.foundation.zip
{
    public class clsZIP
    {
        public clsZIP()
        {
        }

        /// <summary>
        /// Packs the file _PathFile alone into _PathFile + ".zip" (replacing an older one) and
        /// returns the path of the archive. _CompressionLevel 0 stores the file, 1 to 5 compress
        /// fast, higher levels compress best.
        /// </summary>
        public string CreateZip(string _PathFile, int _CompressionLevel)
        {
            string _ZipPathFile = _PathFile + ".zip";

            if (File.Exists(_ZipPathFile))
            {
                File.Delete(_ZipPathFile);
            }

            CompressionLevel _Level = _CompressionLevel <= 0 ? CompressionLevel.NoCompression : (_CompressionLevel <= 5 ? CompressionLevel.Fastest : CompressionLevel.Optimal);

            using (ZipArchive _ZipArchive = ZipFile.Open(_ZipPathFile, ZipArchiveMode.Create))
            {
                _ZipArchive.CreateEntryFromFile(_PathFile, Path.GetFileName(_PathFile), _Level);
            }

            return _ZipPathFile;
        }
    }
}
