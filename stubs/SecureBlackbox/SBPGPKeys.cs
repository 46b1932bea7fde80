// Stands in for SecureBlackbox's SBPGPKeys (EldoS SecureBlackbox, not served): OpenPGP keyrings and
// secret and public keys, with the members that the callers use, doing the work through
// BouncyCastle.Cryptography. A key is saved and loaded as an OpenPGP transferable key (binary, or
// ASCII armored when asked). Generate makes a primary key with one subkey; the algorithm numbers
// are OpenPGP's (1, 2, 3 RSA, 16 ElGamal), Expires is in days (0: never).
using System;
using System.Collections.Generic;
using System.IO;
using Org.BouncyCastle.Bcpg;
using Org.BouncyCastle.Bcpg.OpenPgp;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Agreement;
using Org.BouncyCastle.Crypto.Generators;
using Org.BouncyCastle.Crypto.Parameters;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.Security;

namespace SBPGPKeys
{
    public class TElPGPKeyring
    {
        internal readonly List<TElPGPPublicKey> PublicKeys = new List<TElPGPPublicKey>();
        internal readonly List<TElPGPSecretKey> SecretKeys = new List<TElPGPSecretKey>();

        public void AddPublicKey(TElPGPPublicKey key)
        {
            PublicKeys.Add(key);
        }

        // As in SecureBlackbox, the secret key's public key joins the keyring too.
        public void AddSecretKey(TElPGPSecretKey key)
        {
            SecretKeys.Add(key);
            PublicKeys.Add(key.PublicKey);
        }

        internal PgpSecretKey FindSecretKey(long keyId)
        {
            foreach (TElPGPSecretKey key in SecretKeys)
            {
                PgpSecretKey found = key.Ring == null ? null : key.Ring.GetSecretKey(keyId);
                if (found != null) return found;
            }
            return null;
        }
    }

    public class TElPGPPublicKey
    {
        internal PgpPublicKeyRing Ring;

        public TElPGPPublicKey()
        {
        }

        internal TElPGPPublicKey(PgpPublicKeyRing ring)
        {
            Ring = ring;
        }

        public void LoadFromStream(Stream stream)
        {
            Ring = new PgpPublicKeyRing(PgpUtilities.GetDecoderStream(stream));
        }

        public void SaveToStream(Stream stream, bool armor)
        {
            KeyIO.Save(Ring.GetEncoded(), stream, armor);
        }

        // The first key of the ring that can encrypt (the primary key or a subkey).
        internal PgpPublicKey EncryptionKey
        {
            get
            {
                if (Ring == null) return null;
                foreach (PgpPublicKey key in Ring.GetPublicKeys())
                {
                    if (key.IsEncryptionKey && !key.IsRevoked()) return key;
                }
                return null;
            }
        }
    }

    public class TElPGPSecretKey
    {
        private static readonly SecureRandom Random = new SecureRandom();
        internal PgpSecretKeyRing Ring;
        private TElPGPPublicKey publicKey;

        public TElPGPPublicKey PublicKey
        {
            get
            {
                if (publicKey == null && Ring != null)
                {
                    var encoded = new MemoryStream();
                    foreach (PgpPublicKey key in Ring.GetPublicKeys()) key.Encode(encoded);
                    publicKey = new TElPGPPublicKey(new PgpPublicKeyRing(encoded.ToArray()));
                }
                return publicKey;
            }
        }

        public void Generate(string passphrase, int bits, int algorithm, int subkeyBits, int subkeyAlgorithm, string userName, int expires)
        {
            DateTime now = DateTime.UtcNow;
            PgpKeyPair master = NewKeyPair((PublicKeyAlgorithmTag)algorithm, bits, now);
            PgpKeyPair subkey = NewKeyPair((PublicKeyAlgorithmTag)subkeyAlgorithm, subkeyBits, now);

            var masterPackets = new PgpSignatureSubpacketGenerator();
            masterPackets.SetKeyFlags(false, PgpKeyFlags.CanCertify | PgpKeyFlags.CanSign);
            var subPackets = new PgpSignatureSubpacketGenerator();
            subPackets.SetKeyFlags(false, PgpKeyFlags.CanEncryptCommunications | PgpKeyFlags.CanEncryptStorage);
            if (expires > 0)
            {
                masterPackets.SetKeyExpirationTime(false, expires * 86400L);
                subPackets.SetKeyExpirationTime(false, expires * 86400L);
            }

            bool protect = !string.IsNullOrEmpty(passphrase);
            var generator = new PgpKeyRingGenerator(PgpSignature.PositiveCertification, master, userName,
                protect ? SymmetricKeyAlgorithmTag.Aes256 : SymmetricKeyAlgorithmTag.Null,
                protect ? passphrase.ToCharArray() : new char[0], protect, masterPackets.Generate(), null, Random);
            generator.AddSubKey(subkey, subPackets.Generate(), null);
            // Read back from its encoding, so that the subkey's public part is a public subkey packet.
            Ring = new PgpSecretKeyRing(generator.GenerateSecretKeyRing().GetEncoded());
            publicKey = null;
        }

        public void LoadFromStream(Stream stream)
        {
            Ring = new PgpSecretKeyRing(PgpUtilities.GetDecoderStream(stream));
            publicKey = null;
        }

        public void SaveToStream(Stream stream, bool armor)
        {
            KeyIO.Save(Ring.GetEncoded(), stream, armor);
        }

        private static PgpKeyPair NewKeyPair(PublicKeyAlgorithmTag algorithm, int bits, DateTime time)
        {
            IAsymmetricCipherKeyPairGenerator generator;
            switch (algorithm)
            {
                case PublicKeyAlgorithmTag.RsaGeneral:
                case PublicKeyAlgorithmTag.RsaEncrypt:
                case PublicKeyAlgorithmTag.RsaSign:
                    generator = new RsaKeyPairGenerator();
                    generator.Init(new RsaKeyGenerationParameters(BigInteger.ValueOf(0x10001), Random, bits, 100));
                    break;
                case PublicKeyAlgorithmTag.ElGamalEncrypt:
                    generator = new ElGamalKeyPairGenerator();
                    generator.Init(new ElGamalKeyGenerationParameters(Random, ElGamalGroup(bits)));
                    break;
                default:
                    // DSA (17) and any other algorithm number end here with NotSupportedException,
                    // so only RSA and ElGamal keys can be generated, though SecureBlackbox's
                    // Generate also makes DSA keys.
                    throw new NotSupportedException("Public key algorithm " + (int)algorithm + " is not supported.");
            }
            return new PgpKeyPair(algorithm, generator.GenerateKeyPair(), time);
        }

        // ElGamal over the published MODP group of that size, else over a newly made group.
        private static ElGamalParameters ElGamalGroup(int bits)
        {
            DHParameters group = null;
            switch (bits)
            {
                case 1024: group = DHStandardGroups.rfc2409_1024; break;
                case 1536: group = DHStandardGroups.rfc3526_1536; break;
                case 2048: group = DHStandardGroups.rfc3526_2048; break;
                case 3072: group = DHStandardGroups.rfc3526_3072; break;
                case 4096: group = DHStandardGroups.rfc3526_4096; break;
            }
            if (group != null) return new ElGamalParameters(group.P, group.G);
            var parameters = new ElGamalParametersGenerator();
            parameters.Init(bits, 20, Random);
            return parameters.GenerateParameters();
        }
    }

    internal static class KeyIO
    {
        internal static void Save(byte[] encoded, Stream stream, bool armor)
        {
            if (!armor)
            {
                stream.Write(encoded, 0, encoded.Length);
                return;
            }
            var armored = new MemoryStream();
            using (var output = new ArmoredOutputStream(armored))
            {
                output.Write(encoded, 0, encoded.Length);
            }
            byte[] text = armored.ToArray();
            stream.Write(text, 0, text.Length);
        }
    }
}
