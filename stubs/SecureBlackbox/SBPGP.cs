// Stands in for SecureBlackbox's SBPGP (EldoS SecureBlackbox, not served): the OpenPGP writer and
// reader, with the members that the callers use, doing the work through BouncyCastle.Cryptography.
// The writer encrypts to the encryption key of every public key in EncryptingKeys (public key
// encryption, the one type the callers use), as a literal data packet (UseOldPackets: old packet
// format), optionally compressed (ZIP) and ASCII armored; UseNewFeatures adds the integrity
// (MDC) packet. The reader decrypts with a secret key of DecryptingKeys whose key id the message
// names (keys without a passphrase) and writes the plain data to OutputStream. Both raise an
// exception where no key fits or the data is not OpenPGP.
using System;
using System.Collections.Generic;
using System.IO;
using Org.BouncyCastle.Bcpg;
using Org.BouncyCastle.Bcpg.OpenPgp;
using Org.BouncyCastle.Security;
using SBPGPConstants;
using SBPGPKeys;

namespace SBPGP
{
    public enum TSBPGPEncryptionType
    {
        etPublicKey
    }

    public class TElPGPWriter
    {
        private static readonly SecureRandom Random = new SecureRandom();

        public bool Armor { get; set; }
        public List<string> ArmorHeaders { get; } = new List<string>();
        public string ArmorBoundary { get; set; } = "PGP MESSAGE";
        public bool Compress { get; set; }
        public TSBPGPEncryptionType EncryptionType { get; set; }
        public TSBPGPProtectionType Protection { get; set; }
        public List<string> Passphrases { get; } = new List<string>();
        public int SymmetricKeyAlgorithm { get; set; } = (int)SymmetricKeyAlgorithmTag.Cast5;
        public DateTime Timestamp { get; set; } = DateTime.Now;
        public bool UseNewFeatures { get; set; }
        public bool UseOldPackets { get; set; }
        public TElPGPKeyring EncryptingKeys { get; set; }

        // count 0: the source up to its end.
        public void Encrypt(Stream source, Stream destination, long count)
        {
            byte[] data = StreamData.Read(source, count);

            var generator = new PgpEncryptedDataGenerator((SymmetricKeyAlgorithmTag)SymmetricKeyAlgorithm, UseNewFeatures, Random);
            if (EncryptingKeys != null)
            {
                foreach (TElPGPPublicKey key in EncryptingKeys.PublicKeys)
                {
                    PgpPublicKey encryptionKey = key.EncryptionKey;
                    if (encryptionKey != null) generator.AddMethod(encryptionKey);
                }
            }

            var message = new MemoryStream();
            using (Stream encrypted = generator.Open(message, new byte[1 << 16]))
            {
                var compressor = Compress ? new PgpCompressedDataGenerator(CompressionAlgorithmTag.Zip) : null;
                Stream literalTarget = compressor == null ? encrypted : compressor.Open(encrypted);
                var literal = new PgpLiteralDataGenerator(UseOldPackets);
                using (Stream plain = literal.Open(literalTarget, PgpLiteralData.Binary, "", data.Length, Timestamp))
                {
                    plain.Write(data, 0, data.Length);
                }
                if (compressor != null) compressor.Close();
            }

            byte[] result = message.ToArray();
            if (Armor)
            {
                var armored = new MemoryStream();
                using (var output = new ArmoredOutputStream(armored))
                {
                    foreach (string header in ArmorHeaders)
                    {
                        int colon = header.IndexOf(':');
                        if (colon > 0) output.SetHeader(header.Substring(0, colon).Trim(), header.Substring(colon + 1).Trim());
                    }
                    output.Write(result, 0, result.Length);
                }
                result = armored.ToArray();
            }
            destination.Write(result, 0, result.Length);
        }
    }

    public class TElPGPReader
    {
        public TElPGPKeyring DecryptingKeys { get; set; }
        public Stream OutputStream { get; set; }

        // count 0: the source up to its end.
        public void DecryptAndVerify(Stream source, long count)
        {
            var input = PgpUtilities.GetDecoderStream(new MemoryStream(StreamData.Read(source, count)));
            var factory = new PgpObjectFactory(input);
            PgpObject next = factory.NextPgpObject();
            while (next is PgpMarker) next = factory.NextPgpObject();
            var list = next as PgpEncryptedDataList;
            if (list == null) throw new PgpException("The data is no OpenPGP encrypted message.");

            foreach (PgpEncryptedData data in list.GetEncryptedDataObjects())
            {
                var keyData = data as PgpPublicKeyEncryptedData;
                PgpSecretKey secretKey = keyData == null || DecryptingKeys == null ? null : DecryptingKeys.FindSecretKey(keyData.KeyId);
                if (secretKey == null) continue;

                PgpPrivateKey privateKey = secretKey.ExtractPrivateKey(new char[0]);
                WritePlain(keyData.GetDataStream(privateKey));
                if (keyData.IsIntegrityProtected() && !keyData.Verify())
                    throw new PgpException("The message failed its integrity check.");
                return;
            }
            throw new PgpException("No decrypting key fits the message.");
        }

        private void WritePlain(Stream stream)
        {
            var factory = new PgpObjectFactory(stream);
            for (PgpObject next = factory.NextPgpObject(); next != null; next = factory.NextPgpObject())
            {
                var compressed = next as PgpCompressedData;
                if (compressed != null)
                {
                    WritePlain(compressed.GetDataStream());
                    continue;
                }
                var literal = next as PgpLiteralData;
                if (literal != null) literal.GetInputStream().CopyTo(OutputStream);
            }
        }
    }

    internal static class StreamData
    {
        internal static byte[] Read(Stream source, long count)
        {
            var buffer = new MemoryStream();
            if (count <= 0)
            {
                source.CopyTo(buffer);
                return buffer.ToArray();
            }
            var chunk = new byte[81920];
            while (count > 0)
            {
                int read = source.Read(chunk, 0, (int)Math.Min(chunk.Length, count));
                if (read <= 0) break;
                buffer.Write(chunk, 0, read);
                count -= read;
            }
            return buffer.ToArray();
        }
    }
}
