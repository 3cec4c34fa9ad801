/*
 * Computes a CRC-32 checksum of a file's bytes and returns it as lowercase hex. CalculateCRC32
 * opens the file, reads the first 4096-byte block and builds a 256-entry table from the reflected
 * polynomial 0xEDB88320. It then passes the filled buffer and its count to CalculateCRCHashValue,
 * which folds each byte through the table and keeps reading until the stream ends.
 */
using System;
using System.IO;

namespace OmniVest
{
    public class OmniVestUtils
    {
        public static string CalculateCRC32(string file)
        {
            try
            {
                using (FileStream stream = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.Read, 8192))
                {
                    long result = 0xFFFFFFFF;
                    int readSize = 0x1000;
                    byte[] buffer = new byte[readSize + 1];
                    int cnt = stream.Read(buffer, 0, readSize);

                    long[] crcTable = new long[0x100 + 1];
                    long hwPolynomial = 0xEDB88320;
                    long crc = 0;
                    long tableIndex = 0;

                    try
                    {
                        // create crc hash table
                        crc = CreateCRC32Table(crcTable, (uint)hwPolynomial, crc);

                        // A failure while hashing returns the exception message in place of a
                        // checksum. A failure opening the file is logged below and yields an empty
                        // string.
                        return CalculateCRCHashValue(stream, ref result, buffer, readSize, ref cnt, crcTable, ref tableIndex);
                    }
                    catch (Exception ex)
                    {
                        return ex.Message;
                    }
                }
            }
            catch (Exception ex)
            {
                DrasaDex.modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
                return "";
            }
        }

        private static string CalculateCRCHashValue(FileStream stream, ref long result, byte[] buffer, int readSize, ref int cnt, long[] crcTable, ref long tableIndex)
        {
            while (cnt > 0)
            {
                for (int i = 0; i <= cnt - 1; i++)
                {
                    tableIndex = (result & 0xFF) ^ buffer[i];
                    // Acts as an unsigned right shift by eight within 32 bits: the mask keeps bits
                    // 8 to 31, and dividing by 0x100 moves them down.
                    result = ((result & 0xFFFFFF00) / 0x100) & 0xffffff;
                    result = result ^ crcTable[tableIndex];
                }

                cnt = stream.Read(buffer, 0, readSize);
            }

            // The x2 format sets only a minimum width, so a checksum with leading zero nibbles
            // prints fewer digits; for example, 0x00ABCDEF gives abcdef.
            return string.Format("{0:x2}", result);
        }

        private static long CreateCRC32Table(long[] crcTable, uint polynomial, long crc)
        {
            for (int i = 0; i <= 0xFF; i++)
            {
                crc = i;

                for (int j = 8; j >= 1; j += -1)
                {
                    if ((crc & 1) == 1)
                    {
                        // One bit step: shift right by one within 31 bits, then XOR in the
                        // polynomial when the dropped bit was set.
                        crc = ((crc & 0xFFFFFFFE) / 2) & 0x7FFFFFFF;
                        crc ^= polynomial;
                    }
                    else crc = ((crc & 0xFFFFFFFE) / 2) & 0x7FFFFFFF;
                }

                crcTable[i] = crc;
            }

            return crc;
        }
    }
}
