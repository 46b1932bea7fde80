using System;
using System.IO;
using System.Reflection;
using Org.BouncyCastle.Bcpg.OpenPgp;
using Xunit;

namespace MellaLor.Tests
{
    public class EncryptionTests
    {
        [Fact]
        public void Encrypt_GivesOpenPgpDataForTheEmbeddedPublicKey()
        {
            byte[] data = Convert.FromBase64String(new Itf().Encrypt("proxy-user"));

            var list = (PgpEncryptedDataList)new PgpObjectFactory(data).NextPgpObject();
            var packet = Assert.IsType<PgpPublicKeyEncryptedData>(Assert.Single(list.GetEncryptedDataObjects()));

            // the message is for the encryption key of the public key that the unit holds
            string pubKey = (string)typeof(DataEncryptionUnit)
                .GetField("pubKeyStrng", BindingFlags.NonPublic | BindingFlags.Instance)
                .GetValue(new DataEncryptionUnit());
            var ring = new PgpPublicKeyRing(Convert.FromBase64String(pubKey));
            Assert.NotNull(ring.GetPublicKey(packet.KeyId));
            Assert.True(ring.GetPublicKey(packet.KeyId).IsEncryptionKey);
        }

        [Fact]
        public void Decrypt_WithThePlaceholderPrivateKey_GivesEmptyText()
        {
            // The private key in the code is a placeholder, not a key: Decrypt reports the error
            // and answers "", so stored proxy credentials read back empty.
            var itf = new Itf();
            Assert.Equal("", itf.Decrypt(itf.Encrypt("secret")));
        }
    }
}
