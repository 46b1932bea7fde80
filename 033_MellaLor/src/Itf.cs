namespace MellaLor
{
    public class Itf
    {
        private DataEncryptionUnit cryptUnit;

        public Itf()
        {
            cryptUnit = new DataEncryptionUnit();
        }

        /// <summary>
        /// Encrypts specified string
        /// </summary>
        /// <param name="inputVal">string to be encrypted</param>
        /// <returns>encrypted string</returns>
        public string Encrypt(string inputVal)
        {
            return cryptUnit.Encrypt(inputVal);
        }

        /// <summary>
        /// Decrypts specified string
        /// </summary>
        /// <param name="encryptedVal">string to be decrypted</param>
        /// <returns>decrypted string</returns>
        public string Decrypt(string encryptedVal)
        {
            return cryptUnit.Decrypt(encryptedVal);
        }
    }
}
