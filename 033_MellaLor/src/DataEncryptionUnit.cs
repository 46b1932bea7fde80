/*
 * Encrypts strings with OpenPGP public-key encryption and decrypts them again, using the SBPGP
 * classes. The constructor stores two base64 key blobs. Encrypt and Decrypt each turn one of them
 * into a keyring through GetKeyring: the public key for Encrypt, the secret key for Decrypt.
 * Encrypt turns text into bytes, encrypts them as a binary message and returns it as base64, and
 * Decrypt undoes those steps in reverse. Both return an empty string for blank input or when an
 * exception is caught.
 */
using System;
using System.Text;
using System.IO;
using SBPGP;
using SBPGPKeys;
using SBPGPConstants;
using SBUtils;
using IxsaLix.Diagnostics;
using Microsoft.VisualBasic;

namespace MellaLor
{
    /// <summary>
    /// Provides means for encryption/decryption of string values
    /// </summary>
    public class DataEncryptionUnit
    {
        /// <summary>
        /// Base64 of a binary OpenPGP public key, decoded by GetKeyring each time Encrypt runs.
        /// </summary>
        private string pubKeyStrng;
        /// <summary>
        /// Base64 of the secret key Decrypt hands to GetKeyring. Values encrypted with pubKeyStrng
        /// decrypt only if this key pairs with it; otherwise Decrypt's catch returns an empty
        /// string.
        /// </summary>
        private string pvtKeyStrng;

        public DataEncryptionUnit()
        {
            pubKeyStrng = "xo0EUJqCKQMEAMVo+LoiNN98kgq38Ec3F7AqKqt04uOlYF7pi285uoZj1axaY1SK85XkUn3cu/e2HnloDeNX8iIb4u7qVEfVfBFPiMvvJCQk5K+cHbfNMb59obuy4tVVWzpDym9QtQ4EwDzTg3dlw8K5Nzlys8LYH6c8vgaefXjS6xWPEKC91whLABEBAAHNCHVzZXJuYW1lwp8EEAMCABMCmQEFAlCagiwJEFZB9h0gbLbWAABAyAQAtwwEkTVwpTaIL7u8aQVTSzoeosp1MbwkgJoOuxGT5GGimMggDylTcXmAYxEIw07ppeHqFVry1eYJMjqs69LlLkHi0/DffcG3PWR8JKAwazQMeJuJ9WrkpZQSRdc+nPW+zhCM2qVe4T11zgzufrnzV3zDO15Cns993a8plJVeP0HOwE0EUJqCLBAEAPXn3d6js4/HxEIXCHVaDeO4bxuUXRA2QVU+KFIPMLwY6hQmZOg5S+Euvl7QpxUTqR5zFc3SGgBX2aiYBhxamk1+a9v9H5hzWIxdedS44LjwcwEcotcj6maRxONxL4un5SCEmofNxA2wD8nuN0/HPPAZJMV2Kp5r8F+6rLTM0cOHAAQLA/9DJKAoC59Fm4X3VfVb3LwJDa3Rfxpsk0vXcYxO15ujVTiYgttJ8Dp/YZsGUSrLhzAWBM3aV3mkqeIAwubMoXau+Sk9ALNSVQoqOvUvDse55rnOyDwLeL9VUI00IEokyjg4rlevlIQ63cdyj34/X+8fIWWxOoAmR8f2vfAcESyCNsKcBBgDAgAQBQJQmoIsCRBWQfYdIGy21gAAoQwD/0g4yjtfADW6XFARkefGtNhgnTc3wgeJL5Z4DCA8EsifAEx6vizkx3TxHlUBnllVdq/JD9YEX9q7NC37udktQQ4hBsy/sfCFTH0q2yb5QV2IOfDtd4GybGwI6WifFV993vXF2/p7vjloDIEz+2M7QOe3wSEbXUywIwkyE+I/VbJK";
            pvtKeyStrng = "<PGP_SECRET_KEY_BASE64>";
        }

        public string Encrypt(string inputVal)
        {
            string retVal;

            // A null argument throws here, outside the try block. Whitespace-only input returns an
            // empty string without encrypting anything.
            if (inputVal.Trim() == "")
            {
                return "";
            }

            retVal = "";

            // The library license is set on every call, before any PGP object is created.
            SBUtils.__Global.SetLicenseKey("<SECUREBLACKBOX_LICENSE_KEY>");

            try
            {
                // Decrypt decodes with the same Encoding.Default, so text round-trips only when
                // both calls run under the same default encoding.
                Encoding encd = Encoding.Default;
                byte[] outBytes, byteArr;
                MemoryStream encrStrm, outStrm;
                TElPGPWriter pgpWriter = new TElPGPWriter();

                outStrm = new MemoryStream();
                encrStrm = new MemoryStream();
                byteArr = encd.GetBytes(inputVal);

                outStrm.Write(byteArr, 0, byteArr.Length);
                outStrm.Flush();
                // The writer reads from the current position, so without this rewind it would
                // start at the end and encrypt no bytes.
                outStrm.Seek(0, SeekOrigin.Begin);

                // The output is binary rather than ASCII-armored, because the bytes are
                // base64-encoded at the end instead.
                pgpWriter.Armor = false;
                pgpWriter.ArmorHeaders.Clear();
                pgpWriter.ArmorHeaders.Add("Version: EldoS OpenPGPBlackbox (.NET edition)");
                pgpWriter.ArmorBoundary = "PGP MESSAGE";
                pgpWriter.Compress = false;
                pgpWriter.EncryptionType = TSBPGPEncryptionType.etPublicKey;
                pgpWriter.Protection = TSBPGPProtectionType.ptLow;
                pgpWriter.Passphrases.Clear();
                pgpWriter.SymmetricKeyAlgorithm = 3;
                pgpWriter.Timestamp = System.DateTime.Now;
                pgpWriter.UseNewFeatures = false;
                pgpWriter.UseOldPackets = false;
                // If the key fails to load, GetKeyring reports the error and returns a keyring
                // with no key in it.
                pgpWriter.EncryptingKeys = GetKeyring(pubKeyStrng, true);

                pgpWriter.Encrypt(outStrm, encrStrm, 0);

                encrStrm.Seek(0, SeekOrigin.Begin);
                outBytes = encrStrm.ToArray();
                outStrm.Close();
                outStrm.Dispose();
                encrStrm.Close();
                encrStrm.Dispose();
                // Base64 makes the binary message safe to hold in a string. Decrypt expects
                // exactly this form.
                retVal = Convert.ToBase64String(outBytes);
            }
            catch (Exception ex)
            {
                // Any failure gives an empty string, the same result as blank input.
                ErrorReporting.ReportError(ex);
                retVal = "";
            }

            return retVal;
        }

        public string Decrypt(string encryptedVal)
        {
            string retVal;

            if (encryptedVal.Trim() == "")
            {
                return "";
            }

            retVal = "";

            SBUtils.__Global.SetLicenseKey("<SECUREBLACKBOX_LICENSE_KEY>");

            try
            {
                byte[] outBytes;
                Encoding encd = Encoding.Default;
                byte[] byteArr;
                MemoryStream encrStrm, outStrm;
                TElPGPReader pgpReader = new TElPGPReader();
             
                outStrm = new MemoryStream();
                encrStrm = new MemoryStream();
                // Input that is not valid base64 throws FormatException, which the catch below
                // handles.
                byteArr = Convert.FromBase64String(encryptedVal);

                encrStrm.Write(byteArr, 0, byteArr.Length);
                encrStrm.Flush();
                encrStrm.Seek(0, SeekOrigin.Begin);

                pgpReader.DecryptingKeys = GetKeyring(pvtKeyStrng, false);
                // The reader writes the decrypted plaintext into outStrm, and it is read back from
                // there after the call.
                pgpReader.OutputStream = outStrm;
                pgpReader.DecryptAndVerify(encrStrm, 0);

                outStrm.Seek(0, SeekOrigin.Begin);
                outBytes = outStrm.ToArray();
                encrStrm.Close();
                encrStrm.Dispose();
                // Bytes are turned back into text with the same default encoding Encrypt used.
                retVal = encd.GetString(outBytes);
            }
            catch (Exception ex)
            {
                ErrorReporting.ReportError(ex);
                retVal = "";
            }

            return retVal;
        }

        /// <summary>
        /// Builds a single-key keyring from base64 key data, loading it as a public key when pub is
        /// true and as a secret key otherwise.
        /// </summary>
        private TElPGPKeyring GetKeyring(string keyStrng, bool pub)
        {
            byte[] byteArr;
            TElPGPKeyring keyRing;
            MemoryStream strm = new MemoryStream();

            // This decode sits outside the try block, so invalid base64 throws to the caller,
            // where Encrypt's or Decrypt's catch handles it.
            byteArr = Convert.FromBase64String(keyStrng);
            keyRing = new TElPGPKeyring();

            try
            {
                strm.Write(byteArr, 0, byteArr.Length);
                strm.Flush();
                strm.Seek(0, SeekOrigin.Begin);

                if (pub)
                {
                    TElPGPPublicKey pubKey = new TElPGPPublicKey();

                    pubKey.LoadFromStream(strm);

                    keyRing.AddPublicKey(pubKey);
                }
                else
                {
                    TElPGPSecretKey pvtKey = new TElPGPSecretKey();

                    pvtKey.LoadFromStream(strm);

                    keyRing.AddSecretKey(pvtKey);
                }

                strm.Close();
                strm.Dispose();
            }
            catch (Exception ex)
            {
                // After a load error the keyring is still returned, but without the key.
                ErrorReporting.ReportError(ex);
            }

            return keyRing;
        }

    }
}
